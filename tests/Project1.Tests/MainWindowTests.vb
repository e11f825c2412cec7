''' <summary>
''' Builds the main window without showing it and checks its title, the indices of its three frames,
''' the key-quality label, and the path from mouse movement into the random seed.
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub MainWindowBuildsWithItsTitle()
        Using Window As New Project1.Form1()
            Assert.Equal("ULTRA v1.0.3 Demo for file and text encryption", Window.Text)
            ' Each frame must be registered in the Frame array under its own index, 0, 1 and 2.
            Assert.Equal({0S, 1S, 2S}, {Window._Frame_0, Window._Frame_1, Window._Frame_2}.Select(Function(Box) Window.Frame.GetIndex(Box)))
        End Using
    End Sub

    <Fact>
    Public Sub TypingAKeyUpdatesKeyQuality()
        Using Window As New Project1.Form1()
            Window.txtKey.Text = "abcde"
            Assert.Equal("Key Quality:  15%", Window.lblKeyQuality.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MovingTheMouseOverAFrameFeedsTheRandomSeed()
        Using Window As New Project1.Form1()
            Dim OnMouseMove = GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' OnMouseMove is protected, so reflection calls it to raise the frame's MouseMove,
            ' which the frame array passes on.
            OnMouseMove.Invoke(Window._Frame_1, {New MouseEventArgs(MouseButtons.None, 0, 10, 3, 0)})
            ' 10 and 3 pixels are 150 and 45 twips at 96 DPI, fed as one character.
            Dim SeedString = GetType(Project1.ULTRA).GetField("SeedString", BindingFlags.NonPublic Or BindingFlags.Static)
            ' The last seed character is Chr(187), the XOR of the two twip values.
            Assert.EndsWith(Chr(150 Xor 45), CStr(SeedString.GetValue(Nothing)))
        End Using
    End Sub
End Class
