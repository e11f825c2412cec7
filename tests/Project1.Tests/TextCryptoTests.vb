''' <summary>
''' Round-trips text through the window's text button and checks the block format around the result.
''' It then checks that each failing call to ULTRA.UltraText returns its input unchanged, with the
''' expected error code and message.
''' </summary>
Public Class TextCryptoTests
    Private Const Original As String = "Hello world..." & vbCrLf & "Grüße for 5 €, twice: Grüße for 5 €!"
    Private Const Key As String = "Secret-Key9"

    <Fact>
    Public Sub TextCryptoRoundTripsThroughTheWindow()
        Using Window As New Project1.Form1()
            Window.Show()
            Window.txtKey.Text = Key
            Window.txtPCC.Text = "my pcc"
            Window.txtBox.Text = Original
            Window.cmdText.PerformClick()
            Dim Lines() As String = Window.txtBox.Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
            Assert.Equal("--- BEGIN ULTRA MESSAGE ---", Lines(0))
            Assert.Equal("Version: ULTRA v1.0.3", Lines(1))
            Assert.Equal("--- END OF MESSAGE ---", Lines(Lines.Length - 1))
            ' Every line between the two header lines and the footer must be Base64 of at most 60
            ' characters.
            For I As Integer = 2 To Lines.Length - 2
                Assert.Matches("^[A-Za-z0-9+/=]{0,60}$", Lines(I))
            Next
            ' A second click decodes the block back to the original, including the non-ASCII
            ' characters and the CR LF.
            Window.cmdText.PerformClick()
            Assert.Equal(Original, Window.txtBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TextErrorsLeaveTheTextAsItWas()
        Dim Block As String = Project1.ULTRA.UltraText(Original, Key, "pcc")
        Dim Lines() As String = Block.Split(New String() {vbCrLf}, StringSplitOptions.None)
        ' Body holds the Base64 lines alone, without the two header lines and the footer.
        Dim Body As String = String.Join(vbCrLf, Lines, 2, Lines.Length - 3)
        ' Whitespace-only text gives 1 and weak keys give 3. A wrong key or pcc gives 33, even
        ' when it differs only in its last characters. A missing begin or end line gives 30, and
        ' an unknown version gives 10.
        Dim Cases = New(Text As String, Key As String, Pcc As String, Code As Short)() {
            ("  " & vbCrLf, Key, "", 1),
            (Original, "abcd", "", 3),
            (Original, "abcabc", "", 3),
            (Block, "Wrong-Key9", "pcc", 33),
            (Block, Key, "other", 33),
            (Block, "Secret-Wxyz", "pcc", 33),
            (Block, Key, "pcX", 33),
            (Lines(0) & vbCrLf & Lines(1) & vbCrLf & Body, Key, "pcc", 30),
            (Lines(1) & vbCrLf & Body & vbCrLf & Lines(Lines.Length - 1), Key, "pcc", 30),
            (Block.Replace("v1.0.3", "v9.9.9"), Key, "pcc", 10)}
        For Each c In Cases
            Assert.Equal(c.Text, Project1.ULTRA.UltraText(c.Text, c.Key, c.Pcc))
            Assert.Equal(c.Code, Project1.ULTRA.UltraReturnValue)
            Assert.EndsWith("(Error " & c.Code & ")", Project1.ULTRA.UltraReturnString)
        Next
    End Sub

    <Fact>
    Public Sub AWrongKeyNeverThrows()
        ' About one block in 128 decodes under a wrong key to a dummy length under 2.
        For I As Integer = 1 To 1000
            Dim Block As String = Project1.ULTRA.UltraText("Hello world " & I, Key, "")
            ' Each block must come back unchanged with code 33 instead of raising an exception.
            Assert.Equal(Block, Project1.ULTRA.UltraText(Block, "Wrong-Key9", ""))
            Assert.Equal(33, Project1.ULTRA.UltraReturnValue)
        Next
    End Sub
End Class
