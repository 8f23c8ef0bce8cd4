' Checks a typed command against a command tree stored in tables commands1 to commands10, where
' each row's ref column holds its parent row's cmd_index. It handles two cases: a word at index 3
' of cmd_typed_split that fills a placeholder entry instead of matching a keyword, and whether the
' matched path at levels four to ten closes on an "end_cmd" row. The methods read the path the
' caller already matched from cmdindex, and the typed words from cmd_typed_split. On a match, they
' fill routvbles through find_rout_vbles using the same SQL, then pass a space-joined path to
' config_rename_check for rename and annotate, or to config_modify for other verbs. Results come
' back only through shared state such as cmd_status and statementpathcheck, and Option Strict Off
' lets the reader's Object fields be assigned to and compared with String and Boolean without
' casts.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class JunosExSim
	Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Matches the typed word at index 3 against the placeholder children of the level-2 row
    ''' already matched, then updates the configuration and decides whether the command is complete,
    ''' incomplete or needs to go on to level four.
    ''' </summary>
    Private Sub checkfor_anglebracfor_thirdlevel()
        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim rscmd3 As String
        Dim typed_3rd_level As String
        Dim lead_stmt As Boolean
        Dim str As String
        Dim ind_str As Integer
        ' With the OleDb provider, % in LIKE stands for any run of characters, so this pattern
        ' selects every level-3 command text that begins with "<". Whether the typed word fits is
        ' left to identfier_syntax_validate.
        Dim linebreak3rd As String = "<%"
        Dim next_level_same_hierarchy As Boolean

        ' The nested IN clauses keep only rows whose ref is cmdindex(2), and only if that row in
        ' turn hangs under cmdindex(1). LIKE with no wildcard in the index value acts as an
        ' equality test.
        strsql = "SELECT * From commands3 WHERE commands3.command like '" + linebreak3rd + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "')) "
        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        ' Rows whose pattern rejects the typed word are skipped. Most accepted rows end the loop,
        ' but the branch that descends into check_commandinfourthlevel lets the loop go on to any
        ' further placeholder rows.
        Do While rsid.Read
            rscmd3 = rsid("command")
            ' Reading index 3 needs at least four typed words, so every branch below can rely on
            ' UBound(cmd_typed_split) being 3 or more.
            typed_3rd_level = cmd_typed_split(3)
            If identfier_syntax_validate(rscmd3, typed_3rd_level) = True Then
                ' Slot 2 stores the typed value rather than the "<...>" pattern, together with
                ' that row's same-hierarchy and leaf flags, before ChkForHieriarchy receives them
                ' with the index 2.
                commands(2) = cmd_typed_split(3)
                cmd_smae_hier(2) = rsid("nextcmd_same_hierarchy")
                blnLeafStmt(2) = rsid("leaf_stmt")
                Call ChkForHieriarchy(cmd_smae_hier(2), blnLeafStmt(2), 2) '2 is the hiererarchy index 
                ' Clears routvbles so that find_rout_vbles starts from empty entries instead of
                ' values left by an earlier command.
                For ind_str = 0 To UBound(routvbles)
                    routvbles(ind_str) = ""
                Next
                find_rout_vbles(strsql)
                ' The path is word 1, extended by word 2 when cmd_smae_hier(0) is True or
                ' blnLeafStmt(1) is False. For "set a b v" with blnLeafStmt(1) False the path is
                ' "a b"; with blnLeafStmt(1) True and cmd_smae_hier(0) False it is just "a". The
                ' value v always goes as the separate third argument.
                str = cmd_typed_split(1)
                If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                    str = str + " " + cmd_typed_split(2)
                End If


                ' Rename and annotate only verify, and do not modify. A failed check sets
                ' statementpathcheck False and leaves the loop without touching cmd_status.
                If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                    If Not config_rename_check(routvbles, str, cmd_typed_split(3)) Then
                        statementpathcheck = False
                        Exit Do
                    End If
                Else
                    config_modify(routvbles, str, cmd_typed_split(3))
                End If

                ' Word 3 was already read, so UBound <= 3 here means exactly four words and the
                ' line ends at the value. A node that expects more words is marked "Incomplete
                ' Command" first, and the fourth-level end check may then clear that or replace
                ' it.
                If rsid("nextlevel") = True And UBound(cmd_typed_split) <= 3 Then
                    cmd_status = "Incomplete Command"
                    cmdindex(3) = rsid("cmd_index")
                    lead_stmt = rsid("leaf_stmt")
                    next_level_same_hierarchy = rsid("nextcmd_same_hierarchy")
                    checkfor_endcommandin_fourthlevel(lead_stmt, next_level_same_hierarchy)
                    Exit Do
                ElseIf rsid("nextlevel") = False And UBound(cmd_typed_split) >= 4 Then
                    Exit Do
                ElseIf rsid("nextlevel") = False And UBound(cmd_typed_split) = 3 Then
                    cmd_status = ""
                    Exit Do
                ElseIf rsid("nextlevel") = True And UBound(cmd_typed_split) > 3 Then
                    cmd_status = ""
                End If
                ' Every earlier nextlevel True case with UBound <= 3 has already left the loop, so
                ' this runs only when words exist past index 3. cmdindex(3) must be set first,
                ' because the deeper queries chain on it.
                If rsid("nextlevel") = True Then
                    cmdindex(3) = rsid("cmd_index")
                    lead_stmt = rsid("leaf_stmt")
                    check_commandinfourthlevel(lead_stmt)
                End If
            End If
        Loop
        ' Runs after every Exit Do as well, so the reader opened above is always closed when this
        ' method returns normally.
        rsid.Close()
    End Sub

    ''' <summary>
    ''' Looks for an "end_cmd" child under the level-7 row. If one exists, the configuration path is
    ''' recorded; if not, cmd_status is settled from the verb and the flags the caller passes in.
    ''' </summary>
    Private Sub checkfor_endcommandin_eighthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)

        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' Chains cmdindex(1) through cmdindex(7), so only an end marker under exactly this matched
        ' path counts.
        strsql = "SELECT * From commands8 WHERE commands8.command like '" + ending_stmt + "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "'))))))) "

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        ' Only the existence of a row matters, so the reader is closed straight away instead of
        ' being held open during the calls below.
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""

            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next
            find_rout_vbles(strsql)
            ' Words 1 to 5 always form the path, which needs at least six typed words. Word 6
            ' joins when cmd_smae_hier(4) is True or blnLeafStmt(5) is False. For example, "set a
            ' b c d e f" gives "a b c d e" or "a b c d e f".
            strx = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5)
            If cmd_smae_hier(4) = True Or blnLeafStmt(5) = False Then
                strx = strx + " " + cmd_typed_split(6)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                ' The end marker carries no typed value, so the third argument is empty.
                If Not config_rename_check(routvbles, strx, "") Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                config_modify(routvbles, strx, "")
            End If
        Else
            ' Without an end marker, edit on a leaf row is rejected. Any other verb besides set
            ' has its status cleared when nxtcmdher is False. For set, or when nxtcmdher is True,
            ' whatever status the caller left stays in place, such as "Incomplete Command".
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same end-marker check one table up, under the level-4 row. The path is the shortest among
    ''' the levels past four: words 1 and 2, plus word 3 when cmd_smae_hier(1) is True or
    ''' blnLeafStmt(2) is False.
    ''' </summary>
    Private Sub checkfor_endcommandin_fifthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' Chains cmdindex(1) through cmdindex(4) to fix the level-5 parent.
        strsql = "SELECT * From commands5 WHERE commands5.command like '" + ending_stmt + "' and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "')))) "

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""

            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next
            find_rout_vbles(strsql)
            ' For "set a b c", this yields "a b", or "a b c" when the flags allow word 3. At least
            ' three words are needed before this line.
            strx = cmd_typed_split(1) + " " + cmd_typed_split(2)

            If cmd_smae_hier(1) = True Or blnLeafStmt(2) = False Then
                strx = strx + " " + cmd_typed_split(3)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, strx, "") Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                ' Config_modify receives an empty value, because the terminating row has nothing
                ' typed to store.
                config_modify(routvbles, strx, "")
            End If

        Else
            ' This branch only sets cmd_status. It leaves routvbles and the configuration
            ' untouched, because no end marker was found.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called from checkfor_anglebracfor_thirdlevel right after it sets "Incomplete Command".
    ''' Finding an "end_cmd" row under cmdindex(3) therefore turns that into a complete command,
    ''' while not finding one may keep it.
    ''' </summary>
    Private Sub checkfor_endcommandin_fourthlevel(ByVal leafstmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' Chains cmdindex(1) through cmdindex(3), so the caller must have set cmdindex(3) before
        ' calling.
        strsql = "SELECT * From commands4 WHERE commands4.command like '" + ending_stmt + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "'))) "

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""

            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next
            find_rout_vbles(strsql)
            ' The path is word 1, plus word 2 under the same flag rule as the third-level method.
            ' Word 3 is not part of the path, because it is the value that method already
            ' validated.
            strx = cmd_typed_split(1)
            If cmd_smae_hier(0) = True Or blnLeafStmt(1) = False Then
                strx = strx + " " + cmd_typed_split(2)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                ' Unlike the other levels, rename and annotate here receive word 3, the
                ' placeholder value, as the third argument. Config_modify below still receives an
                ' empty string.
                If Not config_rename_check(routvbles, strx, cmd_typed_split(3)) Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else
                config_modify(routvbles, strx, "")
            End If
        Else
            ' Edit on a leaf is rejected. For set, the "Incomplete Command" set by the caller
            ' survives, because neither branch fires.
            If cmd_typed_split(0) = "edit" And leafstmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checks for an "end_cmd" row under the level-8 row. When found, it records a path built from
    ''' words 1 to 6 plus word 7 under the flag rule.
    ''' </summary>
    Private Sub checkfor_endcommandin_ninethlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)

        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' The subquery chain runs from cmdindex(8) down to cmdindex(1), so all eight slots must
        ' hold the path matched so far.
        strsql = "SELECT * From commands9 WHERE commands9.command like '" + ending_stmt + "' and ref in (SELECT cmd_index From commands8 WHERE commands8.cmd_index like '" + CStr(cmdindex(8)) + "' and ref in ( SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "' ))))))))"

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""
            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next

            find_rout_vbles(strsql)

            ' This needs at least seven words. For "set a b c d e f g", it gives "a b c d e f", or
            ' appends g when cmd_smae_hier(5) is True or blnLeafStmt(6) is False.
            strx = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6)
            If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                strx = strx + " " + cmd_typed_split(7)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, strx, "") Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                config_modify(routvbles, strx, "")
            End If
        Else
            ' When no marker exists, this is the same verb rule as at the other levels: edit on a
            ' leaf is an error, a non-set verb with nxtcmdher False is cleared, and otherwise the
            ' status is untouched.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' End-marker check under the level-6 row. The path is words 1 to 4, plus word 5 when
    ''' cmd_smae_hier(3) is True or blnLeafStmt(4) is False.
    ''' </summary>
    Private Sub checkfor_endcommandin_seventhlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' Chains cmdindex(1) through cmdindex(6).
        strsql = "SELECT * From commands7 WHERE commands7.command like '" + ending_stmt + "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "')))))) "

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""
            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next

            find_rout_vbles(strsql)

            ' At least five typed words are needed here. For "set a b c d e", the path is "a b c
            ' d" or "a b c d e".
            strx = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4)
            If cmd_smae_hier(3) = True Or blnLeafStmt(4) = False Then
                strx = strx + " " + cmd_typed_split(5)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, strx, "") Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                config_modify(routvbles, strx, "")
            End If
        Else
            ' If the verb is set, or nxtcmdher is True, cmd_status keeps the value set before this
            ' call.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' End-marker check under the level-5 row. The path is words 1 to 3, plus word 4 when
    ''' cmd_smae_hier(2) is True or blnLeafStmt(3) is False.
    ''' </summary>
    Private Sub checkfor_endcommandin_sixthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' Chains cmdindex(1) through cmdindex(5).
        strsql = "SELECT * From commands6 WHERE commands6.command like '" + ending_stmt + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "'))))) "

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""
            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next

            find_rout_vbles(strsql)

            ' At least four typed words are needed. For "set a b c d", this gives "a b c", or "a b
            ' c d" when word 4 is allowed.
            strx = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3)
            If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                strx = strx + " " + cmd_typed_split(4)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                ' A failed rename or annotate check clears statementpathcheck and returns, with
                ' cmd_status already cleared above.
                If Not config_rename_check(routvbles, strx, "") Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                config_modify(routvbles, strx, "")
            End If

        Else
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If
    End Sub
    ''' <summary>
    ''' End-marker check under the level-9 row, the deepest handled here. The path is words 1 to 7,
    ''' plus word 8 when cmd_smae_hier(6) is True or blnLeafStmt(7) is False.
    ''' </summary>
    Private Sub checkfor_endcommandin_tenthlevel(ByVal leaf_stmt As Boolean, ByVal nxtcmdher As Boolean)
        Dim strsql As String
        Dim cmdfind As OleDb.OleDbCommand
        Dim rsid As OleDb.OleDbDataReader
        Dim strx As String
        Dim ind_str As Integer
        Dim ending_stmt As String = "end_cmd"

        ' Chains all nine cmdindex slots from 9 down to 1.
        strsql = "SELECT * From commands10 WHERE commands10.command like '" + ending_stmt + "' and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" + CStr(cmdindex(9)) + "' and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" + CStr(cmdindex(8)) + "' and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" + CStr(cmdindex(7)) + "' and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" + CStr(cmdindex(6)) + "' and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" + CStr(cmdindex(5)) + "'  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" + CStr(cmdindex(4)) + "' and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" + CStr(cmdindex(3)) + "' and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" + CStr(cmdindex(2)) + "' and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" + CStr(cmdindex(1)) + "'))))))))) "

        cmdfind = New OleDb.OleDbCommand(strsql, con)
        rsid = cmdfind.ExecuteReader
        Dim blnEndFound As Boolean = rsid.HasRows
        rsid.Close()
        If blnEndFound Then
            cmd_status = ""
            For ind_str = 0 To UBound(routvbles)
                routvbles(ind_str) = ""
            Next

            find_rout_vbles(strsql)

            ' At least eight typed words are needed. For "set a b c d e f g h", this gives "a b c
            ' d e f g", or appends h under the flag rule.
            strx = cmd_typed_split(1) + " " + cmd_typed_split(2) + " " + cmd_typed_split(3) + " " + cmd_typed_split(4) + " " + cmd_typed_split(5) + " " + cmd_typed_split(6) + " " + cmd_typed_split(7)
            If cmd_smae_hier(6) = True Or blnLeafStmt(7) = False Then
                strx = strx + " " + cmd_typed_split(8)
            End If

            If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                If Not config_rename_check(routvbles, strx, "") Then
                    statementpathcheck = False
                    Exit Sub
                End If
            Else

                config_modify(routvbles, strx, "")
            End If
        Else
            ' Without a marker, only cmd_status can change here. The routvbles and the
            ' configuration are left as they were.
            If cmd_typed_split(0) = "edit" And leaf_stmt = True Then
                cmd_status = "Synatx error,cannot move to that hiererchy"
            ElseIf nxtcmdher = False And cmd_typed_split(0) <> "set" Then
                cmd_status = ""
            End If

        End If
    End Sub
End Class
