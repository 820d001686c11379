Namespace MSOffice.Excel
    ''' <summary>
    ''' Wraps a late-bound shape. Application and Nodes are exposed, each wrapped when not null.
    ''' </summary>
    Public Class Shape
        Inherits ComObject

        Friend Sub New(shape As Object)
            MyBase.New(shape)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Dim o = Tag.Application
                If (o Is Nothing) Then Return Nothing
                Return New Application(o)
            End Get
        End Property

        Public ReadOnly Property Nodes As ShapeNodes
            Get
                Dim o = Tag.Nodes
                If (o Is Nothing) Then Return Nothing
                Return New ShapeNodes(o)
            End Get
        End Property
    End Class
End Namespace
