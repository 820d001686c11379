' Wraps a collection of ranges, exposing its count, owning application and indexed elements, with
' each element read returned as a new Range.
Namespace MSOffice.Excel
Public Class Ranges
    Inherits ComObject
    Friend Sub New(ranges As Object)
        MyBase.New(ranges)
    End Sub
#Region "Propiedades"
    Public ReadOnly Property Application As Application
        Get
            Dim o As Object = Tag.Application
            Return If(o Is Nothing, Nothing, New Application(o))
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Tag.Count
        End Get
    End Property

    ''' <summary>
    ''' The index is passed as given; Nothing from the lookup stays Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(index As Object) As Range
        Get
            Dim o As Object = Tag.Item(index)
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
    End Property
#End Region
End Class
End Namespace
