''' <summary>
''' Checks ULTRA.KeyQuality scores: short, repeating or single-letter keys score 0, an uppercase
''' letter, a digit or a symbol raises the score, and a long mixed key reaches 100.
''' </summary>
Public Class KeyQualityTests
    <Theory>
    <InlineData("abcd", 0)>
    <InlineData("abcabc", 0)>
    <InlineData("aaaaa", 0)>
    <InlineData("abcde", 15)>
    <InlineData("Abcde", 18)>
    <InlineData("abcd1", 21)>
    <InlineData("abcd!", 22)>
    <InlineData("Abcde1!", 52)>
    <InlineData("Abcdefghijklmnop1!", 100)>
    Public Sub KeyQualityFollowsItsRules(ByVal Key As String, ByVal Expected As Short)
        Assert.Equal(Expected, Project1.ULTRA.KeyQuality(Key))
    End Sub
End Class
