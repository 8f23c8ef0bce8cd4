''' <summary>
''' Checks the start screen: Enter opens a session at R1's prompt, and resetting the controls brings
''' back the press-Enter message.
''' </summary>
Public Class SessionTests
    <Fact>
    Public Sub EnterStartsTheSessionOnTheFirstDefaultDevice()
        Using c As New SimConsole
            Assert.Equal("Press ""Enter"" to start", c.Text)
            c.Type("~")
            Assert.EndsWith("user@R1>", c.Text)
            c.Sim.initialize_controls_variables()
            Assert.Equal("Press ""Enter"" to start", c.Text)
        End Using
    End Sub
End Class
