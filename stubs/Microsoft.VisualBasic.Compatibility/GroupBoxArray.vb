' Stand-in for the VB6 compatibility library's GroupBoxArray (Microsoft.VisualBasic.Compatibility.VB6),
' which is not to be had here: a control array of GroupBoxes, each kept under its index.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class GroupBoxArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly mItems As New Dictionary(Of Short, GroupBox)

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal Box As GroupBox, ByVal Index As Short)
            mItems(Index) = Box
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
