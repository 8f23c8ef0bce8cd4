' Resolves one typed command word at the third, fifth, eighth or tenth position against a tiered
' command tree held in the tables commands1 to commands10, where each row's ref points at a
' cmd_index in the tier above. Each routine builds a nested LIKE query from the typed word as a
' prefix and the parent indexes already saved in cmdindex, then counts the matching rows. No match
' hands off to an angle-bracket check, two or more is reported as ambiguous, and exactly one is
' taken as the match. A match is recorded in the shared arrays commands, cmdindex, cmd_smae_hier
' and blnLeafStmt, and the outcome is left in cmd_status for callers to read. The fifth and eighth
' level routines also pass the match through ChkForHieriarchy, find_rout_vbles and then
' config_rename_check or config_modify before moving to the next level.
Imports System.Data.OleDb
Partial Public Class JunosExSim
   Inherits System.Windows.Forms.UserControl

#Region " Chk For Command Hierarchy "

   ''' <summary>
   ''' Matches word 9 of the typed command against commands10, limited to rows whose ancestry runs
   ''' through cmdindex(0) to cmdindex(8). It returns "Command Not Found" unless there is no match,
   ''' in which case it returns the result of anglebrac_checkfor_tenthlevel. On a single match it
   ''' only stores commands(9) and goes no deeper.
   ''' </summary>
   Private Function check_commandin_tenthlevel() As String
       Dim returnvalue As String
       Dim Initial As String
       Dim dr As OleDbDataReader
       Dim rowCount As Integer
       Dim cmdcheck As OleDbCommand
       Dim qry1 As String
       Dim bypass_level As Boolean

       ' Apostrophes are doubled so the word can sit inside a SQL string literal, and % makes it a
       ' prefix match: "inter" becomes "inter%", and "a'b" becomes "a''b%".
       Initial = Replace(cmd_typed_split(9), "'", "''") & "%"
       returnvalue = "Command Not Found"

       ' Each nested subquery limits a tier's ref to the parent cmd_index saved in cmdindex. These
       ' values are used as LIKE patterns, so without wildcard characters they match the stored
       ' index exactly.
       qry1 = "SELECT * From commands10 WHERE commands10.command like '" & Initial & "'" _
                & " and ref in(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "'" _
                & " and ref in(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "'" _
                & " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "'" _
                & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "'" _
                & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'" _
                & "  and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "'" _
                & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "'" _
                & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "'" _
                & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "'" _
                & ")))))))))"
       cmdcheck = New OleDbCommand(qry1, con)
       ' The reader is read to the end only to count rows, because a data reader does not report a
       ' row count before it is read.
       dr = cmdcheck.ExecuteReader()
       rowCount = 0
       While dr.Read()
           rowCount = rowCount + 1
       End While
       dr.Close()
       ' The row count alone decides the outcome: zero means not found, two or more means the
       ' prefix is ambiguous, and one means a unique match.
       If rowCount = 0 Then
           cmd_status = "Command Not Found"
           returnvalue = anglebrac_checkfor_tenthlevel()
       ElseIf rowCount >= 2 Then
           cmd_status = "Ambigiuos Command"
       ElseIf rowCount = 1 Then
           ' The query is run again because the first reader was used up by counting and has been
           ' closed.
           cmdcheck = New OleDbCommand(qry1, con)
           dr = cmdcheck.ExecuteReader()
           dr.Read()
           cmd_status = ""
           commands(9) = dr.Item("command")
           dr.Close()
       End If
       Return returnvalue
   End Function


   ''' <summary>
   ''' Matches word 2 against commands3 under the parents cmdindex(0) and cmdindex(1). On a single
   ''' match it stores the word and its index in slot 2, then decides from the row's nextlevel flag
   ''' and cmd_typed_words whether to go on to the fourth level.
   ''' </summary>
   Private Function check_commandin_thirdlevel() As String
       Dim Initial As String
       Dim dr As OleDbDataReader
       Dim rowCount As Integer
       Dim cmdcheck As OleDbCommand
       Dim qry1 As String
       Dim returnvalue As String

       Initial = Replace(cmd_typed_split(2), "'", "''") & "%"
       rowCount = 0
       qry1 = "SELECT * From commands3 WHERE commands3.command like '" & Initial & "'" _
                 & " and ref in(SELECT commands2.cmd_index From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "'" _
                 & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')" _
                 & ")"
       cmdcheck = New OleDbCommand(qry1, con)
       dr = cmdcheck.ExecuteReader()
       While dr.Read()
           rowCount = rowCount + 1
       End While
       dr.Close()

       If rowCount = 0 Then
           cmd_status = "Command Not Found"
           returnvalue = anglebrac_checkfor_thirdlevel()
       ElseIf rowCount >= 2 Then
           cmd_status = "Ambigiuos Command"
       ElseIf rowCount = 1 Then
           ' cmd_status stays "Command Not Found" even on a match, unless the fourth-level check
           ' called below changes it.
           cmd_status = "Command Not Found"
           cmdcheck = New OleDbCommand(qry1, con)
           dr = cmdcheck.ExecuteReader()
           dr.Read()
           commands(2) = dr.Item("command")
           cmdindex(2) = dr.Item("cmd_index")
           ' Branch order matters. If nextlevel is true and there are at least 3 words, the fourth
           ' level is checked. If nextlevel is false, the method stops. If nextlevel is true and
           ' there are exactly 2 words, it asks for a possible next command. For example, 3 words
           ' with nextlevel true goes to check_commandin_fourthlevel.
           If dr.Item("nextlevel") = True And cmd_typed_words >= 3 Then
               returnvalue = "Command Not Found"
               returnvalue = check_commandin_fourthlevel()
               ' The jump to myexit makes sure the reader is closed on every branch of a single
               ' match.
               GoTo myexit
           ElseIf dr.Item("nextlevel") = False And cmd_typed_words >= 2 Then
               GoTo myexit
           ElseIf dr.Item("nextlevel") = True And cmd_typed_words = 2 Then
               returnvalue = check_nextcommandin_fourthlevel()
           End If
myexit:
           dr.Close()
       End If
       Return returnvalue
   End Function

   ''' <summary>
   ''' Matches word 8 against commands8 under the parents cmdindex(7) down to cmdindex(1). A single
   ''' match is stored in slot 7 and cmdindex(8). The match is then checked and applied to the
   ''' configuration, and the method either descends, finishes, or reports an incomplete or unknown
   ''' command.
   ''' </summary>
   Private Sub check_commandineigthlevel(ByVal leaf_stmt As Boolean)
       Dim Initial As String
       Dim qry1, qry2, qry3, interface_cmd As String
       Dim dr As OleDbDataReader
       Dim rowCount As Integer
       Dim cmdcheck As OleDbCommand
       Dim cmds As String
       Dim newcmd As Boolean
       Dim i, j, config_keyword_index As Integer
       Dim row_nextlevel, row_leaf, row_samehier, row_index As Object

       Initial = Replace(cmd_typed_split(8), "'", "''") & "%"
       rowCount = 0
       cmd_status = "Command Not Found"
       ' An edit aimed at a leaf statement is rejected at once. Every other verb, and any
       ' non-leaf, goes on to the lookup.
       If leaf_stmt = False Or (cmd_typed_split(0) <> "edit") Then
           qry1 = "SELECT * From commands8 WHERE commands8.command like '" & Initial & "'" _
          & " and ref in(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(7) & "'" _
          & " and ref in(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(6) & "'" _
          & " and ref in(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(5) & "'" _
          & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" _
          & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" _
          & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" _
          & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')" _
          & ")))))) "

           cmdcheck = New OleDbCommand(qry1, con)
           dr = cmdcheck.ExecuteReader()
           rowCount = 0
           While dr.Read()
               rowCount = rowCount + 1
           End While
           dr.Close()
           If rowCount = 0 Then
               ' With no match, the status says an identifier was expected, and the angle-bracket
               ' check may still accept the word as a placeholder value.
               cmd_status = "syntax error, expecting <identifier>."
               checkfor_anglebracfor_eighthlevel()
               Exit Sub
           ElseIf rowCount >= 2 Then
               cmd_status = "Ambigiuos Command"
               Exit Sub
           ElseIf rowCount = 1 Then
               cmdcheck = New OleDbCommand(qry1, con)
               dr = cmdcheck.ExecuteReader()
               dr.Read()
               cmd_status = ""
               ' cmdindex(8) receives the matched index so that the next level can use it as its
               ' parent.
               commands(7) = dr.Item("command")
               cmd_smae_hier(7) = dr.Item("nextcmd_same_hierarchy")
               blnLeafStmt(7) = dr.Item("leaf_stmt")
               cmdindex(8) = dr.Item("cmd_index")
               ' The row's values are copied into locals before the reader is closed, because its
               ' fields cannot be read once it is closed.
               row_nextlevel = dr.Item("nextlevel")
               row_leaf = dr.Item("leaf_stmt")
               row_samehier = dr.Item("nextcmd_same_hierarchy")
               row_index = dr.Item("cmd_index")
               dr.Close()
               ' routvbles is cleared before find_rout_vbles fills it again from the same query,
               ' so no values are left over from an earlier command.
               ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
               For i = 0 To UBound(routvbles)
                   routvbles(i) = ""
               Next
               find_rout_vbles(qry1)

               ' The configuration path is made from words 1 to 6. Word 7 is added only when
               ' cmd_smae_hier(5) is true or blnLeafStmt(6) is false. For typed words w0 to w8,
               ' this gives "w1 w2 w3 w4 w5 w6", plus " w7" when that condition holds.
               cmds = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
               If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                   cmds = cmds & " " & cmd_typed_split(7)
               End If
               ' rename and annotate only check that the path exists. A failed check sets
               ' statementpathcheck to False and stops before any deeper level. Every other verb
               ' has config_modify apply word 8 at that path.
               If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                   If config_rename_check(routvbles, cmds, cmd_typed_split(8)) = False Then
                       statementpathcheck = False
                       Exit Sub
                   End If
               Else
                   config_modify(routvbles, cmds, cmd_typed_split(8))
               End If
               ' After the configuration step, the next move depends on nextlevel and the last
               ' index. More words with a next level go to the ninth level. More words with no
               ' next level are not found. Word 8 as the last word with no next level finishes the
               ' command. A next level with no more words is incomplete.
               If (row_nextlevel = True And UBound(cmd_typed_split) > 8) Then
                   cmdindex(8) = row_index
                   leaf_stmt = row_leaf
                   check_commandinninethlevel(leaf_stmt)
               ElseIf (row_nextlevel = False And UBound(cmd_typed_split) >= 9) Then
                   cmd_status = "Command Not Found"
               ElseIf row_nextlevel = False And UBound(cmd_typed_split) = 8 Then
                   ' Only edit into a leaf is refused here. Any other final word clears the
                   ' status, and the hierarchy and configuration steps run again for word 8.
                   If cmd_typed_split(0) = "edit" And row_leaf = True Then
                       cmd_status = "Synatx error,cannot move to that hiererchy"
                   Else
                       cmd_status = ""
                       ChkForHieriarchy(cmd_smae_hier(7), blnLeafStmt(7), 7)
                       For j = 0 To UBound(routvbles)
                           routvbles(j) = ""
                       Next
                       find_rout_vbles(qry1)

                       cmds = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3) & " " & cmd_typed_split(4) & " " & cmd_typed_split(5) & " " & cmd_typed_split(6)
                       If cmd_smae_hier(5) = True Or blnLeafStmt(6) = False Then
                           cmds = cmds & " " & cmd_typed_split(7)
                       End If
                       If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                           If config_rename_check(routvbles, cmds, cmd_typed_split(8)) = False Then
                               statementpathcheck = False
                           Else

                           End If
                       Else
                           config_modify(routvbles, cmds, cmd_typed_split(8))
                       End If

                   End If



               ElseIf (row_nextlevel = True And UBound(cmd_typed_split) <= 8) Then
                   ' The command stops before a level that requires more words, so the
                   ' end-of-command check gets the matched row's leaf and same-hierarchy flags.
                   cmd_status = "Incomplete Command"
                   leaf_stmt = row_leaf
                   newcmd = row_samehier
                   checkfor_endcommandin_ninethlevel(leaf_stmt, newcmd)
               End If
           End If
       Else
           ' Reached only for an edit whose incoming leaf_stmt is true.
           cmd_status = "Synatx error,cannot move to that hiererchy"
       End If
   End Sub

   ''' <summary>
   ''' Has the same shape as the eighth-level routine, one tier up. Word 5 is matched in commands5
   ''' under the parents cmdindex(4) to cmdindex(1), and a single match is stored in slot 4 and
   ''' cmdindex(5).
   ''' </summary>
   Private Sub check_commandinfifthlevel(ByVal leaf_stmt As Boolean)
       Dim Initial As String
       Dim qry1, qry2, qry3, interface_cmd As String
       Dim dr As OleDbDataReader
       Dim rowCount As Integer
       Dim cmdcheck As OleDbCommand
       Dim cmds As String
       Dim newcmd As Boolean
       Dim i, j, config_keyword_index As Integer
       Dim row_nextlevel, row_leaf, row_samehier, row_index As Object
       ' The word gets the same quote escaping and trailing % as the other levels, so that a typed
       ' abbreviation matches every command that starts with it.
       Initial = Replace(cmd_typed_split(5), "'", "''") & "%"
       rowCount = 0
       cmd_status = "Command Not Found"
       If leaf_stmt = False Or (cmd_typed_split(0) <> "edit") Then
           qry2 = "SELECT * From commands5 WHERE commands5.command like '" & Initial & "'" _
                   & " and ref in(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(4) & "'" _
                   & " and ref in(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(3) & "'" _
                   & " and ref in(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(2) & "'" _
                   & " and ref in(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(1) & "')" _
                   & "))) "

           cmdcheck = New OleDbCommand(qry2, con)
           dr = cmdcheck.ExecuteReader()
           rowCount = 0
           While dr.Read()
               rowCount = rowCount + 1
           End While
           dr.Close()
           If rowCount = 0 Then
               cmd_status = "syntax error, expecting <identifier>."
               checkfor_anglebracfor_fifthlevel()
               Exit Sub
           ElseIf rowCount >= 2 Then
               cmd_status = "Ambigiuos Command"
               Exit Sub
           ElseIf rowCount = 1 Then
               cmdcheck = New OleDbCommand(qry2, con)
               dr = cmdcheck.ExecuteReader()
               dr.Read()
               cmd_status = ""
               commands(4) = dr.Item("command")
               cmd_smae_hier(4) = dr.Item("nextcmd_same_hierarchy")
               blnLeafStmt(4) = dr.Item("leaf_stmt")
               cmdindex(5) = dr.Item("cmd_index")
               row_nextlevel = dr.Item("nextlevel")
               row_leaf = dr.Item("leaf_stmt")
               row_samehier = dr.Item("nextcmd_same_hierarchy")
               row_index = dr.Item("cmd_index")
               dr.Close()
               ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)
               For i = 0 To UBound(routvbles)
                   routvbles(i) = ""
               Next
               find_rout_vbles(qry2)

               ' The path is words 1 to 3, plus word 4 when cmd_smae_hier(2) is true or
               ' blnLeafStmt(3) is false. For example, "set a b c d e" gives "a b c", or "a b c d"
               ' when that condition holds.
               cmds = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
               If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                   cmds = cmds & " " & cmd_typed_split(4)
               End If
               If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                   If config_rename_check(routvbles, cmds, cmd_typed_split(5)) = False Then
                       statementpathcheck = False
                       Exit Sub
                   End If
               Else
                   config_modify(routvbles, cmds, cmd_typed_split(5))
               End If

               ' UBound greater than 5 means at least seven words. For example, indexes 0 to 6
               ' give UBound 6, so the sixth level is checked with the new index as its parent.
               If (row_nextlevel = True And UBound(cmd_typed_split) > 5) Then
                   cmdindex(5) = row_index
                   leaf_stmt = row_leaf
                   check_commandinsixthlevel(leaf_stmt)
               ElseIf (row_nextlevel = False And UBound(cmd_typed_split) >= 6) Then
                   cmd_status = "Command Not Found"
               ElseIf row_nextlevel = False And UBound(cmd_typed_split) = 5 Then
                   If cmd_typed_split(0) = "edit" And row_leaf = True Then
                       cmd_status = "Synatx error,cannot move to that hiererchy"
                   Else
                       cmd_status = ""
                       ChkForHieriarchy(cmd_smae_hier(4), blnLeafStmt(4), 4)
                       For j = 0 To UBound(routvbles)
                           routvbles(j) = ""
                       Next
                       find_rout_vbles(qry2)

                       cmds = cmd_typed_split(1) & " " & cmd_typed_split(2) & " " & cmd_typed_split(3)
                       If cmd_smae_hier(2) = True Or blnLeafStmt(3) = False Then
                           cmds = cmds & " " & cmd_typed_split(4)
                       End If
                       If cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Then
                           If config_rename_check(routvbles, cmds, cmd_typed_split(5)) = False Then
                               statementpathcheck = False
                           Else

                           End If
                       Else
                           config_modify(routvbles, cmds, cmd_typed_split(5))
                       End If
                   End If
               ElseIf (row_nextlevel = True And UBound(cmd_typed_split) = 5) Then
                   cmd_status = "Incomplete Command"
                   leaf_stmt = row_leaf
                   newcmd = row_samehier
                   checkfor_endcommandin_sixthlevel(leaf_stmt, newcmd)
               End If
           End If
       Else
           cmd_status = "Synatx error,cannot move to that hiererchy"
       End If
   End Sub

#End Region
End Class
