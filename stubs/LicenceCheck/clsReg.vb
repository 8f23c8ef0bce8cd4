' Stand-in for the licence library clsRegMain, which can't be had here. It always refuses: every
' activation is reported as not valid, so an exam that has an activation file is never started
' from the launcher. No key, setting or file makes it pass.
Namespace clsRegMain

    Public Class clsReg

        ' prodId: the exam's licence code; activatePath: the folder holding user\PassFile.enc;
        ' drive: the launcher's drive. The real check compares the activation with these.
        Public Function IsMainValid(ByVal prodId As String, ByVal activatePath As String, ByVal drive As String) As Boolean
            Return False
        End Function

    End Class

End Namespace
