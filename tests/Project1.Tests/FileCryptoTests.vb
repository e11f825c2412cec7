''' <summary>
''' Drives file encryption both through the main window and by calling ULTRA.UltraFile directly,
''' each test working inside its own temporary folder that the constructor creates and Dispose
''' deletes with all its contents. NewFile writes the inputs, and RandomBytes gives data that barely
''' compresses and comes out the same on every call. The tests cover round trips, how targets get
''' renamed, error codes with their messages, and cancelling a run with a timer that clicks Cancel
''' and then closes the message the run raises. A last test checks the progress bar drawn during a
''' run.
''' </summary>
Public Class FileCryptoTests
    Implements IDisposable

    Private Const Key As String = "Secret-Key9"
    ''' <summary>
    ''' A fresh GUID name for each test instance keeps repeated or parallel runs from sharing files.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes files left behind by a failing assertion.
        Directory.Delete(Folder, True)
    End Sub

    Private Function NewFile(ByVal Name As String, ByVal Content() As Byte) As String
        ' Assigning to the function name sets the return value, so the full path comes back once
        ' the bytes are written.
        NewFile = Path.Combine(Folder, Name)
        File.WriteAllBytes(NewFile, Content)
    End Function

    Private Shared Function RandomBytes(ByVal Count As Integer) As Byte()
        Dim Content(Count - 1) As Byte
        ' The fixed seed makes equal counts give equal bytes.
        Call New Random(7).NextBytes(Content)
        Return Content
    End Function

    <Fact>
    Public Sub FileCryptoRoundTripsOverTheSameFileThroughTheWindow()
        ' 300 copies of a line with non-ASCII letters, joined by CR LF, compress well, so the
        ' encoded file should come out smaller.
        Dim Content() As Byte = Text.Encoding.UTF8.GetBytes(String.Join(vbCrLf, Enumerable.Repeat("The quick brown fox jumps over the lazy dog, Grüße.", 300)))
        Dim Source As String = NewFile("letter.txt", Content)
        Dim Encoded As String = Path.Combine(Folder, "letter.ucc")
        Using Window As New Project1.Form1()
            Window.Show()
            Window.txtKey.Text = Key
            Window.txtPCC.Text = "my pcc"
            Window.txtSource.Text = Source
            ' With the target equal to the source, encoding writes letter.ucc beside it, removes
            ' the original and points both boxes at the new file.
            Window.txtTarget.Text = Source
            Window.cmdCrypto.PerformClick()
            Assert.Equal(Encoded, Window.txtSource.Text)
            Assert.Equal(Encoded, Window.txtTarget.Text)
            Assert.False(File.Exists(Source))
            Assert.True(New FileInfo(Encoded).Length < Content.Length)
            ' A second click decodes the .ucc file back under its stored name letter.txt and
            ' removes the encoded file, leaving the bytes unchanged.
            Window.cmdCrypto.PerformClick()
            Assert.Equal(Source, Window.txtSource.Text)
            Assert.Equal(Source, Window.txtTarget.Text)
            Assert.False(File.Exists(Encoded))
            Assert.Equal(Content, File.ReadAllBytes(Source))
        End Using
    End Sub

    <Theory>
    <InlineData(20000, False)>
    <InlineData(5000, True)>
    Public Sub FileCryptoRoundTripsDataThatDoesNotCompress(ByVal Count As Integer, ByVal OneByteValue As Boolean)
        ' One case is 20000 random bytes and the other is 5000 copies of byte 65; both must
        ' round-trip.
        Dim Content() As Byte = If(OneByteValue, Enumerable.Repeat(CByte(65), Count).ToArray(), RandomBytes(Count))
        Dim Source As String = NewFile("data.bin", Content)
        ' The target's .dat extension is replaced by .ucc and code 0 means success; the source
        ' stays because the target differs from it.
        Dim Encoded As String = Project1.ULTRA.UltraFile(Source, Path.Combine(Folder, "out.dat"), Key, "")
        Assert.Equal(0, Project1.ULTRA.UltraReturnValue)
        Assert.Equal(Path.Combine(Folder, "out.ucc"), Encoded)
        Assert.True(File.Exists(Source))
        ' Decoding restores the stored extension bin in place of the requested dat.
        Dim Decoded As String = Project1.ULTRA.UltraFile(Encoded, Path.Combine(Folder, "back.dat"), Key, "")
        Assert.Equal(0, Project1.ULTRA.UltraReturnValue)
        Assert.Equal(Path.Combine(Folder, "back.bin"), Decoded)
        Assert.Equal(Content, File.ReadAllBytes(Decoded))
    End Sub

    ' Turns the stored extension "bin" of Encoded into "/../x", which names a file one folder up from the target.
    Private Function ClimbingFile(ByVal Encoded As String) As String
        ' The first 30 bytes are kept as they are; only the rest is decoded, edited and encoded
        ' again.
        Dim Content() As Byte = File.ReadAllBytes(Encoded)
        Dim Tail() As Byte = Content.Skip(30).ToArray()
        ' SetKey runs before each pass so that decoding and re-encoding start from the same key
        ' state.
        Project1.ULTRA.SetKey(Key, "")
        Project1.ULTRA.DecodeByteArray(Tail)
        ' Tail(0) gives the offset of the three-byte extension: the bytes before it stay, the
        ' extension is swapped for the five bytes /../x, and the rest follows.
        Tail = Tail.Take(Tail(0)).Concat(Text.Encoding.ASCII.GetBytes("/../x")).Concat(Tail.Skip(Tail(0) + 3)).ToArray()
        Project1.ULTRA.SetKey(Key, "")
        Project1.ULTRA.EncodeByteArray(Tail)
        Return NewFile("climbing.ucc", Content.Take(30).Concat(Tail).ToArray())
    End Function

    <Fact>
    Public Sub FileErrorsWriteNothing()
        ' Encoding data.bin to a target named data.bin yields data.ucc, which the wrong-key,
        ' climbing-name and weak-key cases reuse.
        Dim Encoded As String = Project1.ULTRA.UltraFile(NewFile("data.bin", RandomBytes(20000)), Path.Combine(Folder, "data.bin"), Key, "")
        ' Expected codes are 4 for a missing source, 6 for an empty one, 23 for a wrong key, 20
        ' for a .ucc file that was never encoded, 23 for a stored name that leaves the folder, and
        ' 3 for the weak key abcd.
        Dim Cases = New(Source As String, Key As String, Code As Short)() {
            (Path.Combine(Folder, "missing.txt"), Key, 4),
            (NewFile("empty.txt", New Byte() {}), Key, 6),
            (Encoded, "Wrong-Key9", 23),
            (NewFile("plain.ucc", RandomBytes(100)), Key, 20),
            (ClimbingFile(Encoded), Key, 23),
            (Encoded, "abcd", 3)}
        ' The listing is taken after the case files exist, so the final comparison shows that no
        ' run added or removed a file.
        Dim Before() As String = Directory.GetFiles(Folder)
        For Each c In Cases
            ' On error UltraFile returns the source path unchanged, and its message ends with the
            ' code in brackets.
            Assert.Equal(c.Source, Project1.ULTRA.UltraFile(c.Source, Path.Combine(Folder, "out.txt"), c.Key, ""))
            Assert.Equal(c.Code, Project1.ULTRA.UltraReturnValue)
            Assert.EndsWith("(Error " & c.Code & ")", Project1.ULTRA.UltraReturnString)
        Next
        Assert.Equal(Before, Directory.GetFiles(Folder))
    End Sub

    ' Clicks Cancel once a run has locked the buttons, then notes the code and closes the error message box.
    Private Shared Function Canceller(ByVal Cancel As Button, ByVal Reported As List(Of Short)) As Timer
        ' A Windows Forms timer ticks on the UI thread, so it fires only while the run lets
        ' messages through; each 10 ms tick clicks Cancel if it is enabled.
        Canceller = New Timer() With {.Interval = 10}
        AddHandler Canceller.Tick, Sub()
                                       If Cancel.Enabled Then
                                           Cancel.PerformClick()
                                       Else
                                           ' With Cancel disabled the run has ended, so any open
                                           ' form other than the main window is its message;
                                           ' ToList copies the set before closing changes it, and
                                           ' the code is noted before each close.
                                           For Each Box In Application.OpenForms.OfType(Of Form).Where(Function(Open) Not TypeOf Open Is Project1.Form1).ToList()
                                               Reported.Add(Project1.ULTRA.UltraReturnValue)
                                               Box.Close()
                                           Next
                                       End If
                                   End Sub
        Canceller.Start()
    End Function

    <Fact>
    Public Sub CancelStopsARunAndWritesNothing()
        ' 3,000,000 bytes make the run last long enough for the timer to cancel it partway
        ' through.
        Dim Source As String = NewFile("big.bin", RandomBytes(3000000))
        Dim Encoded As String = Project1.ULTRA.UltraFile(Source, Path.Combine(Folder, "big.ucc"), Key, "")
        Dim Reported As New List(Of Short)
        Using Window As New Project1.Form1(), Clicker As Timer = Canceller(Window.cmdCancelFile, Reported)
            Window.Show()
            Window.txtKey.Text = Key
            ' The plain file is cancelled while encoding and the .ucc file while decoding.
            For Each Name In {Source, Encoded}
                Window.txtSource.Text = Name
                Window.txtTarget.Text = Path.Combine(Folder, "out.bin")
                Window.cmdCrypto.PerformClick()
                Assert.True(Window.cmdCrypto.Enabled)
                Assert.False(Window.cmdCancelFile.Enabled)
            Next
        End Using
        ' A cancelled encode reports 11 and a cancelled decode 21, each once, and only the two
        ' input files remain.
        Assert.Equal({11S, 21S}, Reported)
        Assert.Equal({Source, Encoded}, Directory.GetFiles(Folder).OrderBy(Function(Name) Name))
    End Sub

    <Fact>
    Public Sub CancelDuringTextCryptoKeepsTheText()
        ' 20000 numbered lines make the text run last long enough to cancel.
        Dim Original As String = String.Join(vbCrLf, Enumerable.Range(1, 20000).Select(Function(I) "Line " & I))
        Dim Block As String = Project1.ULTRA.UltraText(Original, Key, "")
        Dim Reported As New List(Of Short)
        Using Window As New Project1.Form1(), Clicker As Timer = Canceller(Window.cmdCancelText, Reported)
            Window.Show()
            Window.txtKey.Text = Key
            For Each Shown In {Original, Block}
                Window.txtBox.Text = Shown
                Window.cmdText.PerformClick()
                ' The box keeps the shown text whether it was plain text or an encoded block.
                Assert.Equal(Shown, Window.txtBox.Text)
                Assert.True(Window.cmdText.Enabled)
                Assert.False(Window.cmdCancelText.Enabled)
            Next
        End Using
        Assert.Equal({11S, 21S}, Reported)
    End Sub

    Private Shared Function BarWidth(ByVal Window As Project1.Form1) As Integer
        Dim Bar As Bitmap = Window.picProgress.Image
        If Bar Is Nothing Then Return 0
        ' Counts the pixels across the middle row that have the box's ForeColor; a missing image
        ' counts as 0.
        Return Enumerable.Range(0, Bar.Width).Count(Function(X) Bar.GetPixel(X, Bar.Height \ 2).ToArgb() = Window.picProgress.ForeColor.ToArgb())
    End Function

    <Fact>
    Public Sub ProgressBarGrowsDuringARunAndEmptiesAtTheEnd()
        Dim Content() As Byte = RandomBytes(3000000)
        Dim Source As String = NewFile("big.bin", Content)
        Dim Widths As New List(Of Integer)
        ' ULTRA draws on the default instance, the window that the program runs.
        Using Window As Project1.Form1 = Project1.My.MyProject.Forms.Form1, Sampler As New Timer()
            ' The timer samples the bar width every 10 ms while PerformClick runs.
            AddHandler Sampler.Tick, Sub() Widths.Add(BarWidth(Window))
            Sampler.Interval = 10
            Sampler.Start()
            Window.Show()
            Window.txtKey.Text = Key
            Window.txtSource.Text = Source
            Window.txtTarget.Text = Source
            For Each Run In {"encode", "decode"}
                Widths.Clear()
                Window.cmdCrypto.PerformClick()
                ' Each run must show at least two different nonzero widths and samples must never
                ' shrink; the bar is empty once the click returns.
                Assert.True(Widths.Distinct().Count(Function(Width) Width > 0) > 1, Run)
                Assert.Equal(Widths.OrderBy(Function(Width) Width), Widths)
                Assert.Equal(0, BarWidth(Window))
            Next
        End Using
        ' Encoding and then decoding over the same path brings back the original bytes.
        Assert.Equal(Content, File.ReadAllBytes(Source))
    End Sub
End Class
