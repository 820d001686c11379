' Wraps a collection of shape nodes, giving its Count, the owning Application and an
' integer-indexed default Item that hands back ShapeNode wrappers.
Namespace MSOffice.Excel
    Public Class ShapeNodes
        Inherits ComObject

        Friend Sub New(shapenodes As Object)
            MyBase.New(shapenodes)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Dim o = Tag.Application
                If (o Is Nothing) Then Return Nothing
                Return New Application(o)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Tag.Count
            End Get
        End Property

        Public Default ReadOnly Property Item(index As Integer) As ShapeNode
            Get
                ' The index goes to Tag.Item unchanged, and each read builds a new ShapeNode, so
                ' two reads of one index give distinct wrapper objects.
                Dim o = Tag.Item(index)
                If (o Is Nothing) Then Return Nothing
                Return New ShapeNode(o)
            End Get
        End Property
    End Class
End Namespace
