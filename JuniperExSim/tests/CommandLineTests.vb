''' <summary>The command tree and the line editing that reads it, on the default devices.</summary>
Public Class CommandLineTests

    ''' <summary>
    ''' Presses Enter once before any test types, so each assertion finds the user@R1&gt; prompt
    ''' ahead of the words it types; in these SendKeys strings "~" is Enter.
    ''' </summary>
    Private Shared Function Started() As SimConsole
        Dim c As New SimConsole
        c.Type("~")
        Return c
    End Function

    <Fact>
    Public Sub WrongWordsGiveTheCodesMessages()
        Using c = Started()
            c.Type("foo~")
            ' An unknown first word is refused at once, and a fresh user@R1> prompt follows the
            ' message.
            Assert.EndsWith("user@R1>foo" & vbCrLf & "syntax error, expecting <Statement>." & vbCrLf & "user@R1>", c.Text)
            ' Every word up to "brief" is known, so only the extra last word is refused, with a
            ' different message than an unknown first word.
            c.Type("show version brief foo~")
            Assert.EndsWith("foo" & vbCrLf & "Command Not Found" & vbCrLf & "user@R1>", c.Text)
            ' "c" is the start of both clear and configure (see the TAB test below), so it cannot
            ' be completed to one command.
            c.Type("c~")
            Assert.EndsWith("user@R1>c" & vbCrLf & "Ambigiuos Command" & vbCrLf & "user@R1>", c.Text)
            ' "show" is a known word, but it needs another word after it before it can run.
            c.Type("show~")
            Assert.EndsWith("user@R1>show" & vbCrLf & "Incomplete Command" & vbCrLf & "user@R1>", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub QuestionMarkListsTheCommandsOfTheMode()
        Using c = Started()
            ' With an empty line, "?" lists only the commands of operational mode.
            c.Type("?")
            Assert.Contains("configure     Manipulate software configuration information", c.Text)
            Assert.DoesNotContain("vlans", c.Text)
            ' After the list, the line is typed again as "show " so the user can go on from where
            ' "?" was pressed.
            c.Type("show ?")
            Assert.Contains("version                                 Show software version", c.Text)
            Assert.EndsWith("user@R1>show ", c.Text)
            ' Only completions that start with "v" are listed, and the partial line "show v" is
            ' shown again after them.
            c.Type("v?")
            Assert.EndsWith("Possible completions:" & vbCrLf & "version                                 Show software version" & vbCrLf & "user@R1>show v", c.Text)
            ' Seven backspaces remove the six characters of "show v", and the seventh falls on an
            ' empty line; "?" in configuration mode then lists that mode's commands.
            c.Type("{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}configure~?")
            Assert.Contains("rollback      Roll back to previous committed configuration", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TabAndSpaceCompleteAnAbbreviation()
        Using c = Started()
            ' One match ("show"), so TAB replaces the abbreviation in place without a list.
            c.Type("sh{TAB}")
            Assert.EndsWith("user@R1>show", c.Text)
            ' A space completes "ver" the same way TAB does, and the space stays after "version".
            c.Type(" ver ")
            Assert.EndsWith("user@R1>show version ", c.Text)
            ' Enter runs show version; "c" then has two matches, so TAB lists both and keeps "c"
            ' on the line.
            c.Type("~c{TAB}")
            Assert.EndsWith("Possible completions:" & vbCrLf & "clear                                   Clear information in the system" & vbCrLf &
                            "configure                               Manipulate software configuration information" & vbCrLf & "user@R1>c", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureEntersAndExitAndQuitLeaveConfigurationMode()
        Using c = Started()
            c.Type("configure~")
            ' Entering configuration mode prints the [edit] banner and switches the prompt from
            ' ">" to "#".
            Assert.EndsWith("Entering into Configuration Mode" & vbCrLf & "[edit]" & vbCrLf & "user@R1#", c.Text)
            c.Type("exit~")
            ' At the top level, exit leaves configuration mode straight away.
            Assert.EndsWith("user@R1#exit" & vbCrLf & "user@R1>", c.Text)
            c.Type("configure~edit system~")
            Assert.EndsWith("[edit system]" & vbCrLf & "user@R1#", c.Text)
            ' The first quit goes from [edit system] to [edit]; the second leaves to the ">"
            ' prompt.
            c.Type("quit~quit~")
            Assert.EndsWith("[edit]" & vbCrLf & "user@R1#quit" & vbCrLf & "user@R1>", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowsRecallCommandsAndHistoryListsThem()
        Using c = Started()
            ' The backspace turns "shox" into "sho", and the "w" makes "show cli".
            c.Type("shox{BACKSPACE}w cli~show version~")
            Assert.Contains("CLI screen width  set to 80", c.Text)
            ' Each UP goes one command further back, so two of them reach "show cli".
            c.Type("{UP}{UP}")
            Assert.EndsWith("user@R1>show cli", c.Text)
            c.Type("{DOWN}")
            Assert.EndsWith("user@R1>show version", c.Text)
            ' Fifteen backspaces clear the twelve characters of "show version"; the extra three on
            ' an empty line leave the prompt in place.
            c.Type("{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}{BACKSPACE}")
            Assert.EndsWith("user@R1>", c.Text)
            c.Type("show cli history~")
            ' History lists the commands oldest first, including the history command itself.
            Assert.Matches("-- show cli\r\n.* -- show version\r\n.* -- show cli history\r\nuser@R1>$", c.Text)
        End Using
    End Sub

    ' A placeholder takes only what its validator accepts: a host name is 1-10 letters and digits.
    <Fact>
    Public Sub PlaceholderRefusesAValueItsValidatorRefuses()
        Using c = Started()
            ' "R1toolongname" has 13 characters, more than the 10 allowed, so the value is refused
            ' and the banner stays [edit].
            c.Type("configure~set system host-name R1toolongname~")
            Assert.EndsWith("syntax error, expecting <identifier>." & vbCrLf & "[edit]" & vbCrLf & "user@R1#", c.Text)
            c.Type("set system host-name R1new~")
            ' The new name is in the prompt at once, before any commit.
            Assert.EndsWith("host-name R1new" & vbCrLf & "[edit]" & vbCrLf & "user@R1new#", c.Text)
        End Using
    End Sub

    ' set may stop only where an end_cmd row allows it; edit may stop on any container.
    <Fact>
    Public Sub SetMayNotEndWhereEditMay()
        Using c = Started()
            c.Type("configure~set protocols ospf~")
            Assert.EndsWith("set protocols ospf" & vbCrLf & "Incomplete Command" & vbCrLf & "[edit]" & vbCrLf & "user@R1#", c.Text)
            c.Type("edit protocols ospf~")
            Assert.EndsWith("[edit protocols ospf]" & vbCrLf & "user@R1#", c.Text)
            ' top returns to [edit]; host-name holds a value and is not a level, so edit refuses
            ' it and the banner stays at [edit].
            c.Type("top~edit system host-name~")
            Assert.EndsWith("Synatx error,cannot move to that hiererchy" & vbCrLf & "[edit]" & vbCrLf & "user@R1#", c.Text)
        End Using
    End Sub
End Class
