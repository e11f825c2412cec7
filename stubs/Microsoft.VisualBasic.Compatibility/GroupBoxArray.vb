' Stand-in for the VB6 compatibility library's GroupBoxArray (Microsoft.VisualBasic.Compatibility.VB6),
' which is not to be had here: a control array of GroupBoxes, each kept under its index, that raises
' MouseMove for every GroupBox it holds.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class GroupBoxArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly mItems As New Dictionary(Of Short, GroupBox)

        Public Event MouseMove As MouseEventHandler

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal Box As GroupBox, ByVal Index As Short)
            mItems(Index) = Box
            AddHandler Box.MouseMove, Sub(sender, e) RaiseEvent MouseMove(sender, e)
        End Sub

        Public Function GetIndex(ByVal Box As GroupBox) As Short
            For Each Item In mItems
                If Item.Value Is Box Then Return Item.Key
            Next
            Return -1
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
