Public Class MainWindowTests
    <Fact>
    Public Sub MainWindowBuildsWithItsTitle()
        Using Window As New Project1.Form1()
            Assert.Equal("ULTRA v1.0.3 Demo for file and text encryption", Window.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TypingAKeyUpdatesKeyQuality()
        Using Window As New Project1.Form1()
            Window.txtKey.Text = "abcde"
            Assert.Equal("Key Quality:  15%", Window.lblKeyQuality.Text)
        End Using
    End Sub
End Class
