' Stand-in for the VB6 compatibility library's pixel-to-twips conversions (Microsoft.VisualBasic.Compatibility.VB6),
' which is not to be had here: 1440 twips an inch over the screen's DPI, so 15 twips a pixel at 96 DPI.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Module Support
        Private Const TwipsPerInch As Double = 1440

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Using Screen As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return X * TwipsPerInch / Screen.DpiX
            End Using
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Using Screen As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return Y * TwipsPerInch / Screen.DpiY
            End Using
        End Function
    End Module
End Namespace
