' Wraps a spreadsheet range object so callers use typed properties and methods instead of the raw
' object given to the constructor. Each member forwards straight to the same-named member on Tag.
' When a getter yields another object, a non-Nothing result is wrapped in a new Range,
' Application, Areas, Characters or Font, and Nothing is passed through. Because of that, every
' read builds a fresh wrapper, and two reads of one property give different instances. Setters and
' methods that take a Range hand over that Range's Tag instead.
Namespace MSOffice.Excel
Public Class Range
    Inherits ComObject
    ''' <summary>
    ''' Friend, so only code in this assembly can create wrappers; the given object goes to the base
    ''' constructor, and every member below then works through Tag.
    ''' </summary>
    Friend Sub New(range As Object)
        MyBase.New(range)
    End Sub
#Region "Propiedades"
    ''' <summary>
    ''' The result is wrapped unless the underlying lookup returns Nothing; the setter reads
    ''' value.Tag directly, so value must not be Nothing.
    ''' </summary>
    Default Public Overloads Property Item(rowIndex As Object) As Range
        Get
            Dim o As Object = Tag.Item(rowIndex)
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
        Set(value As Range)
            Tag.Item(rowIndex) = value.Tag
        End Set
    End Property

    ''' <summary>
    ''' Row-and-column form, e.g. r(2, 3); both indexes are Object and pass through unchanged, so
    ''' their meaning is whatever the underlying Item accepts.
    ''' </summary>
    Default Public Overloads Property Item(rowIndex As Object, columnIndex As Object) As Range
        Get
            Dim o As Object = Tag.Item(rowIndex, columnIndex)
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
        Set(value As Range)
            Tag.Item(rowIndex, columnIndex) = value.Tag
        End Set
    End Property

    Public ReadOnly Property AllowEdit As Boolean
        Get
            Return Tag.AllowEdit
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Dim o As Object = Tag.Application
            Return If(o Is Nothing, Nothing, New Application(o))
        End Get
    End Property

    Public ReadOnly Property Areas As Areas
        Get
            Dim o As Object = Tag.Areas
            Return If(o Is Nothing, Nothing, New Areas(o))
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Dim o As Object = Tag.Cells
            Return If(o Is Nothing, Nothing, New Global.MSOffice.Excel.Range(o))
        End Get
    End Property

    Public ReadOnly Property Characters(start As Integer, length As Integer) As Characters
        Get
            ' start and length are forwarded as given; no range check happens here.
            Dim o As Object = Tag.Characters(start, length)
            Return If(o Is Nothing, Nothing, New Characters(o))
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return Tag.Column
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Dim o As Object = Tag.Columns
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
    End Property

    Public Property ColumnWidth As Double
        Get
            ' A Nothing result becomes 0 instead of reaching the conversion to Double; any other
            ' result is converted on return.
            Dim o As Object = Tag.ColumnWidth
            Return If(o Is Nothing, 0, o)
        End Get
        Set(value As Double)
            Tag.ColumnWidth = value
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Tag.Count
        End Get
    End Property

    Public ReadOnly Property Font As Font
        Get
            Dim o As Object = Tag.Font
            Return If(o Is Nothing, Nothing, New Font(o))
        End Get
    End Property

    Public Property Formula As Object
        Get
            Return Tag.Formula
        End Get
        Set(value As Object)
            Tag.Formula = value
        End Set
    End Property

    Public ReadOnly Property [Next] As Range
        Get
            Dim o As Object = Tag.Next
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
    End Property

    Public Property NumberFormat As String
        Get
            Return Tag.NumberFormat
        End Get
        Set(value As String)
            Tag.NumberFormat = value
        End Set
    End Property

    Public Property NumberFormatLocal As String
        Get
            Return Tag.NumberFormatLocal
        End Get
        Set(value As String)
            Tag.NumberFormatLocal = value
        End Set
    End Property

    Public ReadOnly Property Previous As Range
        Get
            Dim o As Object = Tag.Previous
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
    End Property

    Public ReadOnly Property Row As Integer
        Get
            Return Tag.Row
        End Get
    End Property

    Public Property RowHeight As Double
        Get
            ' Unlike ColumnWidth, there is no Nothing check here; the result is converted to
            ' Double directly.
            Return Tag.RowHeight
        End Get
        Set(value As Double)
            Tag.RowHeight = value
        End Set
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Dim o As Object = Tag.Rows
            Return If(o Is Nothing, Nothing, New Range(o))
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return Tag.Text
        End Get
    End Property

    ''' <summary>
    ''' The data type argument is optional and sent on both read and write, so r.Value = x writes
    ''' with xlRangeValueDefault while r.Value(t) = x writes with t.
    ''' </summary>
    Public Overloads Property Value(Optional ByVal rangeValueDataType As XlRangeValueDataType = XlRangeValueDataType.xlRangeValueDefault) As Object
        Get
            Return Tag.Value(rangeValueDataType)
        End Get
        Set(ByVal value As Object)
            Tag.Value(rangeValueDataType) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes without any data type argument, unlike Value.
    ''' </summary>
    Public Property Value2 As Object
        Get
            Return Tag.Value2
        End Get
        Set(value As Object)
            Tag.Value2 = value
        End Set
    End Property
#Region "Tamaño"
    Public ReadOnly Property Left As Double
        Get
            Return Tag.Left
        End Get
    End Property

    Public ReadOnly Property Top As Double
        Get
            Return Tag.Top
        End Get
    End Property

    Public ReadOnly Property Width As Double
        Get
            Return Tag.Width
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Return Tag.Height
        End Get
    End Property
#End Region
#End Region
#Region "Métodos"
    ''' <summary>
    ''' The underlying result is returned as is, without wrapping.
    ''' </summary>
    Public Function Activate() As Object
        Return Tag.Activate
    End Function

    Public Sub Clear()
        Tag.Clear()
    End Sub

    Public Sub ClearComments()
        Tag.ClearComments()
    End Sub

    Public Sub ClearContents()
        Tag.ClearContents()
    End Sub

    Public Sub ClearFormats()
        Tag.ClearFormats()
    End Sub

    Public Sub ClearHyperlinks()
        Tag.ClearHyperlinks()
    End Sub

    Public Sub ClearNotes()
        Tag.ClearNotes()
    End Sub

    Public Sub ClearOutline()
        Tag.ClearOutline()
    End Sub

    ''' <summary>
    ''' With no destination, the underlying Copy gets no argument at all; otherwise the destination
    ''' is unwrapped to its Tag.
    ''' </summary>
    Public Sub Copy(Optional destination As Range = Nothing)
        If destination Is Nothing Then
            Tag.Copy()
        Else
            Tag.Copy(destination.Tag)
        End If
    End Sub

    Public Overloads Function Insert(shift As XlInsertShiftDirection, copyOrigin As XlInsertFormatOrigin) As Range
        ' Both enum arguments are forwarded; a Nothing result stays Nothing, otherwise it is
        ' wrapped.
        Dim o As Object = Tag.Insert(shift, copyOrigin)
        Return If(o Is Nothing, Nothing, New Range(o))
    End Function

    Public Overloads Function Insert(copyOrigin As XlInsertFormatOrigin) As Range
        ' The empty first slot leaves shift out, so the underlying Insert applies its own default
        ' shift and only copyOrigin is sent.
        Dim o As Object = Tag.Insert(, copyOrigin)
        Return If(o Is Nothing, Nothing, New Range(o))
    End Function

    ''' <summary>
    ''' across is Object so it can stay Nothing; Nothing means Merge is called with no argument
    ''' rather than being passed Nothing.
    ''' </summary>
    Public Sub Merge(Optional across As Object = Nothing)
        If across Is Nothing Then
            Tag.Merge()
        Else
            Tag.Merge(across)
        End If
    End Sub

    Public Sub [Select]()
        Tag.Select()
    End Sub

    Public Sub UnMerge()
        Tag.UnMerge()
    End Sub
#End Region
End Class
End Namespace
