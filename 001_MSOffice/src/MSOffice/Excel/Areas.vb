' Wraps Excel's late-bound Areas collection, the blocks that make up a multi-area range. Item is
' the default property, so areas(i) works. The index goes to Excel unchanged, and each block found
' is wrapped in a new Range.
Namespace MSOffice.Excel
Public Class Areas
    Inherits ComObject
    Friend Sub New(areas As Object)
        MyBase.New(areas)
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Dim app As Object = Me.Tag.Application
            If app Is Nothing Then Return Nothing
            Return New Application(app)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Me.Tag.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Range
        Get
            Dim range As Object = Me.Tag.Item(index)
            If range Is Nothing Then Return Nothing
            Return New Range(range)
        End Get
    End Property
End Class
End Namespace
