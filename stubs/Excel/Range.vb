' Stand-in for Excel (Excel.Application): ranges of cells, their areas, runs of characters and fonts,
' all held by ClosedXML. Only the members that the MSOffice.Excel wrappers call.

' What one index picks in a range: a cell, a row or a column (the ranges Cells, Rows and Columns give).
Friend Enum RangeKind
    Cells
    Rows
    Columns
End Enum

' One or more blocks of cells (areas) on a sheet; the first block answers for the range where Excel
' reads one.
Public Class Range
    Inherits Part
    Friend ReadOnly Sheet As Worksheet
    Friend ReadOnly Blocks As List(Of IXLRange)
    Private ReadOnly Kind As RangeKind

    Friend Sub New(sheet As Worksheet, blocks As IEnumerable(Of IXLRange), Optional kind As RangeKind = RangeKind.Cells)
        MyBase.New(sheet.App)
        Me.Sheet = sheet
        Me.Blocks = blocks.ToList()
        Me.Kind = kind
    End Sub

    Private ReadOnly Property First As IXLRange
        Get
            Return Blocks(0)
        End Get
    End Property

    Private Function Block(firstRow As Integer, firstColumn As Integer, lastRow As Integer, lastColumn As Integer) As Range
        Return New Range(Sheet, {Sheet.Xl.Range(firstRow, firstColumn, lastRow, lastColumn)})
    End Function

    ' Counted from the first cell: (row, column), the column also as letters; or one index, along the
    ' rows, or in a range of rows or columns the row or column of that number. Set from another range,
    ' it takes that range's value.
    Public Property Item(row As Object, Optional column As Object = Nothing) As Object
        Get
            Dim corner = First.RangeAddress.FirstAddress, last = First.RangeAddress.LastAddress
            Dim r = corner.RowNumber, c = corner.ColumnNumber
            If column IsNot Nothing Then
                r += CInt(row) - 1
                c += If(TypeOf column Is String, XLHelper.GetColumnNumberFromLetter(column), CInt(column)) - 1
                Return Block(r, c, r, c)
            End If
            Dim i = CInt(row) - 1
            Select Case Kind
                Case RangeKind.Rows : Return Block(r + i, c, r + i, last.ColumnNumber)
                Case RangeKind.Columns : Return Block(r, c + i, last.RowNumber, c + i)
            End Select
            Dim width = last.ColumnNumber - c + 1
            Return Block(r + i \ width, c + i Mod width, r + i \ width, c + i Mod width)
        End Get
        Set(value As Object)
            Item(row, column).Value = value.Value
        End Set
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Sheet, Blocks, RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(Sheet, Blocks, RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(Sheet, Blocks, RangeKind.Columns)
        End Get
    End Property

    Public ReadOnly Property Areas As Areas
        Get
            Return New Areas(Me)
        End Get
    End Property

    Public ReadOnly Property Characters(start As Integer, length As Integer) As Characters
        Get
            Return New Characters(App, First.FirstCell(), start, length)
        End Get
    End Property

    ' Read from the first cell, set on every cell.
    Public ReadOnly Property Font As Font
        Get
            Dim fonts = {First.FirstCell().Style.Font}.Concat(Blocks.Select(Function(b) b.Style.Font))
            Return New Font(App, Sheet.Book.Xl.Theme, fonts)
        End Get
    End Property

    ' Cells, rows or columns, by the kind of range.
    Public ReadOnly Property Count As Long
        Get
            Select Case Kind
                Case RangeKind.Rows : Return Blocks.Sum(Function(b) CLng(b.RowCount()))
                Case RangeKind.Columns : Return Blocks.Sum(Function(b) CLng(b.ColumnCount()))
            End Select
            Return Blocks.Sum(Function(b) CLng(b.RowCount()) * b.ColumnCount())
        End Get
    End Property

    Public ReadOnly Property Row As Integer
        Get
            Return First.RangeAddress.FirstAddress.RowNumber
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return First.RangeAddress.FirstAddress.ColumnNumber
        End Get
    End Property

    ' A cell's value, computed by ClosedXML when it holds a formula, Empty when blank; a block's is a
    ' two-dimensional array counted from 1. The XML forms of a value are not made here.
    Public Property Value(Optional type As Integer = 10) As Object
        Get
            If type <> 10 Then Throw New NotSupportedException("Only xlRangeValueDefault values are made here.")
            Return Read(AddressOf CellValue)
        End Get
        Set(value As Object)
            Write(value)
        End Set
    End Property

    ' As Value, with dates and times as day numbers.
    Public Property Value2 As Object
        Get
            Return Read(Function(cell) Serial(CellValue(cell)))
        End Get
        Set(value As Object)
            Write(value)
        End Set
    End Property

    Public Property Formula As Object
        Get
            Return Read(Function(cell) If(cell.HasFormula, "=" & cell.FormulaA1, CStr(CellValue(cell))))
        End Get
        Set(value As Object)
            Write(value)
        End Set
    End Property

    Private Shared Function CellValue(cell As IXLCell) As Object
        Dim v = cell.Value
        If Not cell.HasFormula AndAlso "".Equals(v) Then Return Nothing
        Return v
    End Function

    Private Shared Function Serial(v As Object) As Object
        If TypeOf v Is Date Then Return CDate(v).ToOADate()
        If TypeOf v Is TimeSpan Then Return CType(v, TimeSpan).TotalDays
        Return v
    End Function

    Private Function Read(valueOf As Func(Of IXLCell, Object)) As Object
        Dim rows = First.RowCount(), columns = First.ColumnCount()
        If rows = 1 AndAlso columns = 1 Then Return valueOf(First.FirstCell())
        Dim values = Array.CreateInstance(GetType(Object), {rows, columns}, {1, 1})
        For r = 1 To rows
            For c = 1 To columns
                values.SetValue(valueOf(First.Cell(r, c)), r, c)
            Next
        Next
        Return values
    End Function

    ' A two-dimensional array (any lower bounds) fills the first block from its corner; any other value
    ' fills every cell. A text starting with "=" is a formula, as when typed in; written to many cells,
    ' its relative references move with each cell from the first.
    Private Sub Write(value As Object)
        Dim values = TryCast(value, Array)
        If values IsNot Nothing AndAlso values.Rank = 2 Then
            For r = 0 To Math.Min(values.GetLength(0), First.RowCount()) - 1
                For c = 0 To Math.Min(values.GetLength(1), First.ColumnCount()) - 1
                    Put(First.Cell(r + 1, c + 1), values.GetValue(values.GetLowerBound(0) + r, values.GetLowerBound(1) + c))
                Next
            Next
        ElseIf TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then
            Put(First.FirstCell(), value)
            Dim relative = First.FirstCell().FormulaR1C1
            Blocks.ForEach(Sub(b) b.FormulaR1C1 = relative)
        Else
            For Each cell In Blocks.SelectMany(Function(b) b.Cells())
                Put(cell, value)
            Next
        End If
        Sheet.Book.Saved = False
    End Sub

    Private Shared Sub Put(cell As IXLCell, value As Object)
        Dim text = TryCast(value, String)
        If value Is Nothing Then
            cell.Clear(XLClearOptions.Contents)
        ElseIf text IsNot Nothing AndAlso text.StartsWith("=") Then
            cell.FormulaA1 = text.Substring(1)
        Else
            cell.Value = value
        End If
    End Sub

    ' The first cell's value as its number format shows it.
    Public ReadOnly Property Text As String
        Get
            Return Shown(First.FirstCell())
        End Get
    End Property

    ' Formatted by ExcelNumberFormat, which ClosedXML uses (its own GetFormattedString does not reach
    ' the version served here).
    Friend Shared Function Shown(cell As IXLCell) As String
        Return New ExcelNumberFormat.NumberFormat(FormatOf(cell)).Format(CellValue(cell), Globalization.CultureInfo.CurrentCulture, False)
    End Function

    ' A format given by number alone, as ClosedXML gives dates, is read as General here.
    Private Shared Function FormatOf(cell As IXLCell) As String
        Dim format = cell.Style.NumberFormat.Format
        Return If(format = "", "General", format)
    End Function

    Public Property NumberFormat As String
        Get
            Return FormatOf(First.FirstCell())
        End Get
        Set(value As String)
            Blocks.ForEach(Sub(b) b.Style.NumberFormat.Format = value)
        End Set
    End Property

    ' Formats are held in one form here, whatever the locale.
    Public Property NumberFormatLocal As String
        Get
            Return NumberFormat
        End Get
        Set(value As String)
            NumberFormat = value
        End Set
    End Property

    ' Empty when the columns (rows) differ, as Excel gives it.
    Public Property ColumnWidth As Object
        Get
            Return Same(Numbers(First.RangeAddress.FirstAddress.ColumnNumber, First.RangeAddress.LastAddress.ColumnNumber).Select(Function(c) Sheet.Xl.Column(c).Width))
        End Get
        Set(value As Object)
            Blocks.ForEach(Sub(b) Sheet.Xl.Columns(b.RangeAddress.FirstAddress.ColumnNumber, b.RangeAddress.LastAddress.ColumnNumber).Width = value)
        End Set
    End Property

    Public Property RowHeight As Object
        Get
            Return Same(Numbers(Row, First.RangeAddress.LastAddress.RowNumber).Select(Function(r) Sheet.Xl.Row(r).Height))
        End Get
        Set(value As Object)
            Blocks.ForEach(Sub(b) Sheet.Xl.Rows(b.RangeAddress.FirstAddress.RowNumber, b.RangeAddress.LastAddress.RowNumber).Height = value)
        End Set
    End Property

    Private Shared Function Numbers(first As Integer, last As Integer) As IEnumerable(Of Integer)
        Return Enumerable.Range(first, last - first + 1)
    End Function

    Private Shared Function Same(sizes As IEnumerable(Of Double)) As Object
        Dim distinct = sizes.Distinct().ToList()
        Return If(distinct.Count = 1, CObj(distinct(0)), Nothing)
    End Function

    ' Place and size in points: a row's height is held in points; a column's width in characters of
    ' 7 pixels plus 5 pixels of margin, at 96 pixels to the inch.
    Public ReadOnly Property Left As Double
        Get
            Return ColumnPoints(1, Column - 1)
        End Get
    End Property

    Public ReadOnly Property Top As Double
        Get
            Return RowPoints(1, Row - 1)
        End Get
    End Property

    Public ReadOnly Property Width As Double
        Get
            Return ColumnPoints(Column, First.RangeAddress.LastAddress.ColumnNumber)
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Return RowPoints(Row, First.RangeAddress.LastAddress.RowNumber)
        End Get
    End Property

    Private Function ColumnPoints(first As Integer, last As Integer) As Double
        Return Numbers(first, last).Sum(Function(c) Math.Truncate(Sheet.Xl.Column(c).Width * 7 + 5) * 0.75)
    End Function

    Private Function RowPoints(first As Integer, last As Integer) As Double
        Return Numbers(first, last).Sum(Function(r) Sheet.Xl.Row(r).Height)
    End Function

    ' False when a cell of it is locked on a protected sheet.
    Public ReadOnly Property AllowEdit As Boolean
        Get
            Return Not Sheet.Xl.IsProtected OrElse Blocks.All(Function(b) b.Cells().All(Function(cell) Not cell.Style.Protection.Locked))
        End Get
    End Property

    ' The cell right of (left of) the first cell.
    Public ReadOnly Property [Next] As Range
        Get
            Return New Range(Sheet, {First.FirstCell().CellRight().AsRange()})
        End Get
    End Property

    Public ReadOnly Property Previous As Range
        Get
            Return New Range(Sheet, {First.FirstCell().CellLeft().AsRange()})
        End Get
    End Property

    Public Function Activate() As Boolean
        Sheet.Activate()
        Sheet.Xl.ActiveCell = First.FirstCell()
        Return True
    End Function

    Public Function [Select]() As Boolean
        Activate()
        Sheet.Xl.SelectedRanges.RemoveAll()
        Blocks.ForEach(Sub(b) Sheet.Xl.SelectedRanges.Add(b))
        Return True
    End Function

    ' Contents and formats: after ClosedXML's All, the cell read again keeps its old font.
    Public Function Clear() As Boolean
        Return ClearOf(XLClearOptions.AllContents Or XLClearOptions.AllFormats)
    End Function

    Public Function ClearContents() As Boolean
        Return ClearOf(XLClearOptions.Contents)
    End Function

    Public Function ClearFormats() As Boolean
        Return ClearOf(XLClearOptions.AllFormats)
    End Function

    ' Notes and comments are one thing in ClosedXML.
    Public Function ClearComments() As Boolean
        Return ClearOf(XLClearOptions.Comments)
    End Function

    Public Function ClearNotes() As Boolean
        Return ClearOf(XLClearOptions.Comments)
    End Function

    Private Function ClearOf(options As XLClearOptions) As Boolean
        Blocks.ForEach(Sub(b) b.Clear(options))
        Return True
    End Function

    Public Sub ClearHyperlinks()
        For Each cell In Blocks.SelectMany(Function(b) b.CellsUsed()).Where(Function(c) c.HasHyperlink).ToList()
            cell.Hyperlink.Delete()
        Next
    End Sub

    ' Ungroups the range's rows and columns.
    Public Function ClearOutline() As Boolean
        For Each b In Blocks
            Sheet.Xl.Rows(b.RangeAddress.FirstAddress.RowNumber, b.RangeAddress.LastAddress.RowNumber).Ungroup(True)
            Sheet.Xl.Columns(b.RangeAddress.FirstAddress.ColumnNumber, b.RangeAddress.LastAddress.ColumnNumber).Ungroup(True)
        Next
        Return True
    End Function

    ' To the destination's first cell, values, formulas and formats; with none, to the clipboard,
    ' which nothing here pastes from.
    Public Function Copy(Optional destination As Range = Nothing) As Boolean
        If destination IsNot Nothing Then First.CopyTo(destination.First.FirstCell())
        Return True
    End Function

    ' Shifts the cells down (xlShiftDown) or right by the range's size and returns the blank cells put
    ' in their place. With no direction, down unless the range is taller than wide. ClosedXML formats
    ' the new cells from those above or left.
    Public Function Insert(Optional shift As Object = Nothing, Optional copyOrigin As Object = Nothing) As Range
        Dim address = First.RangeAddress.ToStringRelative()
        If If(shift Is Nothing, First.RowCount() <= First.ColumnCount(), CInt(shift) = -4121) Then
            First.InsertRowsAbove(First.RowCount())
        Else
            First.InsertColumnsBefore(First.ColumnCount())
        End If
        Return New Range(Sheet, {Sheet.Xl.Range(address)})
    End Function

    ' Across: each row by itself.
    Public Sub Merge(Optional across As Boolean = False)
        For Each b In Blocks
            If across Then
                For Each line In b.Rows()
                    line.Merge()
                Next
            Else
                b.Merge()
            End If
        Next
    End Sub

    Public Sub UnMerge()
        Blocks.ForEach(Sub(b) b.Unmerge())
    End Sub
End Class

Public Class Areas
    Inherits Part
    Private ReadOnly Owner As Range

    Friend Sub New(owner As Range)
        MyBase.New(owner.App)
        Me.Owner = owner
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Owner.Blocks.Count
        End Get
    End Property

    Public ReadOnly Property Item(index As Integer) As Range
        Get
            Return New Range(Owner.Sheet, {Owner.Blocks(index - 1)})
        End Get
    End Property
End Class

' A run of a cell's text: Length characters from Start (counted from 1).
Public Class Characters
    Inherits Part
    Private ReadOnly Cell As IXLCell
    Private ReadOnly Start As Integer
    Private ReadOnly Length As Integer

    Friend Sub New(app As Application, cell As IXLCell, start As Integer, length As Integer)
        MyBase.New(app)
        Me.Cell = cell
        Me.Start = start
        Me.Length = length
    End Sub

    ' Setting it replaces the run's characters, in a text of one format.
    Public Property Text As String
        Get
            Return Mid(Cell.GetString(), Start, Length)
        End Get
        Set(value As String)
            Dim whole = Cell.GetString()
            Cell.Value = Strings.Left(whole, Start - 1) & value & Mid(whole, Start + Length)
        End Set
    End Property

    Public Property Caption As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Text.Length
        End Get
    End Property

    ' The run's own font, held by ClosedXML as runs of the cell's rich text.
    Public ReadOnly Property Font As Font
        Get
            Dim runs = Cell.RichText.Substring(Start - 1, Math.Min(Length, Cell.GetString().Length - Start + 1))
            Return New Font(App, Cell.Worksheet.Workbook.Theme, runs)
        End Get
    End Property

    ' The reading of the run, held as the cell's phonetic text.
    Public Property PhoneticCharacters As String
        Get
            Return String.Concat(Cell.RichText.Phonetics.Select(Function(p) p.Text))
        End Get
        Set(value As String)
            Cell.RichText.Phonetics.ClearText().Add(value, Start - 1, Start - 1 + Length)
        End Set
    End Property

    Public Function Delete() As Boolean
        Text = ""
        Return True
    End Function

    Public Function Insert(text As String) As Boolean
        Me.Text = text
        Return True
    End Function
End Class

' The font of cells or of a run of characters: read from the first, set on all.
Public Class Font
    Inherits Colored
    Private ReadOnly Targets As IXLFontBase()

    Friend Sub New(app As Application, theme As IXLTheme, targets As IEnumerable(Of IXLFontBase))
        MyBase.New(app, theme)
        Me.Targets = targets.ToArray()
    End Sub

    Private Sub Apply(change As Action(Of IXLFontBase))
        For Each target In Targets
            change(target)
        Next
    End Sub

    Protected Overrides Property Shade As XLColor
        Get
            Return Targets(0).FontColor
        End Get
        Set(value As XLColor)
            Apply(Sub(f) f.FontColor = value)
        End Set
    End Property

    ' The background of text in charts: there are no charts here.
    Public Property Background As Integer
        Get
            Return -4105
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public Property Bold As Boolean
        Get
            Return Targets(0).Bold
        End Get
        Set(value As Boolean)
            Apply(Sub(f) f.Bold = value)
        End Set
    End Property

    Public Property Italic As Boolean
        Get
            Return Targets(0).Italic
        End Get
        Set(value As Boolean)
            Apply(Sub(f) f.Italic = value)
        End Set
    End Property

    ' "Regular", "Bold", "Italic" or "Bold Italic".
    Public Property FontStyle As String
        Get
            Return If(Bold, If(Italic, "Bold Italic", "Bold"), If(Italic, "Italic", "Regular"))
        End Get
        Set(value As String)
            Bold = value.Contains("Bold")
            Italic = value.Contains("Italic")
        End Set
    End Property

    Public Property Name As String
        Get
            Return Targets(0).FontName
        End Get
        Set(value As String)
            Apply(Sub(f) f.FontName = value)
        End Set
    End Property

    Public Property Size As Double
        Get
            Return Targets(0).FontSize
        End Get
        Set(value As Double)
            Apply(Sub(f) f.FontSize = value)
        End Set
    End Property

    Public Property Strikethrough As Boolean
        Get
            Return Targets(0).Strikethrough
        End Get
        Set(value As Boolean)
            Apply(Sub(f) f.Strikethrough = value)
        End Set
    End Property

    Public Property Subscript As Boolean
        Get
            Return Targets(0).VerticalAlignment = XLFontVerticalTextAlignmentValues.Subscript
        End Get
        Set(value As Boolean)
            Align(XLFontVerticalTextAlignmentValues.Subscript, value)
        End Set
    End Property

    Public Property Superscript As Boolean
        Get
            Return Targets(0).VerticalAlignment = XLFontVerticalTextAlignmentValues.Superscript
        End Get
        Set(value As Boolean)
            Align(XLFontVerticalTextAlignmentValues.Superscript, value)
        End Set
    End Property

    Private Sub Align(alignment As XLFontVerticalTextAlignmentValues, value As Boolean)
        Apply(Sub(f) f.VerticalAlignment = If(value, alignment, XLFontVerticalTextAlignmentValues.Baseline))
    End Sub

    ' ClosedXML holds no theme fonts: a font is never one here (xlThemeFontNone).
    Public Property ThemeFont As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property

    ' Excel's XlUnderlineStyle values, in the order of XLFontUnderlineValues.
    Private Shared ReadOnly Underlines As Integer() = {-4119, 5, -4142, 2, 4}

    Public Property Underline As Integer
        Get
            Return Underlines(Targets(0).Underline)
        End Get
        Set(value As Integer)
            Apply(Sub(f) f.Underline = CType(Array.IndexOf(Underlines, value), XLFontUnderlineValues))
        End Set
    End Property
End Class
