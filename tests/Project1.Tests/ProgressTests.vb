Public Class ProgressTests
    Private Shared Function BarWidth(ByVal Window As Project1.Form1) As Integer
        Dim Bar As Bitmap = Window.picProgress.Image
        If Bar Is Nothing Then Return 0
        Return Enumerable.Range(0, Bar.Width).Count(Function(X) Bar.GetPixel(X, Bar.Height \ 2).ToArgb() = Window.picProgress.ForeColor.ToArgb())
    End Function

    <Fact>
    Public Sub ProgressBarGrowsDuringARunAndEmptiesAtTheEnd()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim Content(3000000) As Byte
        Call New Random(3).NextBytes(Content)
        Directory.CreateDirectory(Folder)
        File.WriteAllBytes(Path.Combine(Folder, "big.bin"), Content)
        ' ULTRA draws on the default instance, the window that the program runs.
        Dim Widths As New List(Of Integer)
        Using Window As Project1.Form1 = Project1.My.MyProject.Forms.Form1, Sampler As New Timer()
            AddHandler Sampler.Tick, Sub() Widths.Add(BarWidth(Window))
            Sampler.Interval = 10
            Sampler.Start()
            Window.Show()
            Window.txtKey.Text = "Secret-Key9"
            Window.txtSource.Text = Path.Combine(Folder, "big.bin")
            Window.txtTarget.Text = Window.txtSource.Text
            For Each Run In {"encode", "decode"}
                Widths.Clear()
                Window.cmdCrypto.PerformClick()
                Assert.True(Widths.Distinct().Count(Function(Width) Width > 0) > 1, Run)
                Assert.Equal(Widths.OrderBy(Function(Width) Width), Widths)
                Assert.Equal(0, BarWidth(Window))
            Next
        End Using
        Assert.Equal(Content, File.ReadAllBytes(Path.Combine(Folder, "big.bin")))
        Directory.Delete(Folder, True)
    End Sub
End Class
