' Stands in for ShapeCollection of the VB PowerPacks shapes (Microsoft.VisualBasic.PowerPacks): the
' Shapes of a ShapeContainer. Adding a shape sets its Parent; removing it clears it.
Namespace Microsoft.VisualBasic.PowerPacks

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)

        Private ReadOnly _owner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            _owner = owner
        End Sub

        Public Sub AddRange(shapes As Shape())
            For Each s In shapes
                Add(s)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Shape)
            If item.Parent IsNot Nothing Then item.Parent.Shapes.Remove(item)
            item.SetParent(_owner)
            MyBase.InsertItem(Math.Min(index, Count), item)
            _owner.ShapesChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).SetParent(Nothing)
            MyBase.RemoveItem(index)
            _owner.ShapesChanged()
        End Sub

    End Class

End Namespace
