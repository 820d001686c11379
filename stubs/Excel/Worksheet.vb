' Stand-in for Excel (Excel.Application): a worksheet, held by ClosedXML, and its tab. Only the members
' that the MSOffice.Excel wrappers call.

Public Class Worksheet
    Inherits Part
    Friend ReadOnly Book As Workbook
    Friend ReadOnly Xl As IXLWorksheet
    ' ClosedXML holds pictures only; callouts are held here and are not saved.
    Friend ReadOnly Callouts As New List(Of Shape)

    Friend Sub New(book As Workbook, xl As IXLWorksheet)
        MyBase.New(book.App)
        Me.Book = book
        Me.Xl = xl
    End Sub

    Public ReadOnly Property Cells As Range
        Get
            Return Whole(RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return Whole(RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return Whole(RangeKind.Columns)
        End Get
    End Property

    Private Function Whole(kind As RangeKind) As Range
        Return New Range(Me, {Xl.Range(1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber)}, kind)
    End Function

    ' "A1", "A1:C3", "A:A", or areas split by commas ("A1:B2,D4"); with cell2, the block spanning both.
    Public ReadOnly Property Range(cell1 As String, Optional cell2 As String = Nothing) As Range
        Get
            If cell2 Is Nothing Then Return New Range(Me, Xl.Ranges(cell1))
            Dim a = Xl.Range(cell1).RangeAddress, b = Xl.Range(cell2).RangeAddress
            Dim top = Math.Min(a.FirstAddress.RowNumber, b.FirstAddress.RowNumber), left = Math.Min(a.FirstAddress.ColumnNumber, b.FirstAddress.ColumnNumber)
            Dim bottom = Math.Max(a.LastAddress.RowNumber, b.LastAddress.RowNumber), right = Math.Max(a.LastAddress.ColumnNumber, b.LastAddress.ColumnNumber)
            Return New Range(Me, {Xl.Range(top, left, bottom, right)})
        End Get
    End Property

    ' From the first used cell to the last; A1 on an empty sheet.
    Public ReadOnly Property UsedRange As Range
        Get
            Return New Range(Me, {If(Xl.RangeUsed(XLCellsUsedOptions.All), Xl.Range("A1"))})
        End Get
    End Property

    Public ReadOnly Property Shapes As Shapes
        Get
            Return New Shapes(Me)
        End Get
    End Property

    Public ReadOnly Property Tab As Tab
        Get
            Return New Tab(Me)
        End Get
    End Property

    Public Property Name As String
        Get
            Return Xl.Name
        End Get
        Set(value As String)
            Xl.Name = value
        End Set
    End Property

    Public Property DisplayRightToLeft As Boolean
        Get
            Return Xl.RightToLeft
        End Get
        Set(value As Boolean)
            Xl.RightToLeft = value
        End Set
    End Property

    Public ReadOnly Property StandardHeight As Double
        Get
            Return Xl.RowHeight
        End Get
    End Property

    Public Property StandardWidth As Double
        Get
            Return Xl.ColumnWidth
        End Get
        Set(value As Double)
            Xl.ColumnWidth = value
        End Set
    End Property

    ' xlWorksheet: only worksheets are held here.
    Public ReadOnly Property Type As Integer
        Get
            Return -4167
        End Get
    End Property

    ' Excel's XlSheetVisibility values (True and False as well), in the order of XLWorksheetVisibility.
    Private Shared ReadOnly Visibilities As Integer() = {-1, 0, 2}

    Public Property Visible As Object
        Get
            Return Visibilities(Xl.Visibility)
        End Get
        Set(value As Object)
            Xl.Visibility = CType(Array.IndexOf(Visibilities, CInt(value)), XLWorksheetVisibility)
        End Set
    End Property

    Public ReadOnly Property [Next] As Worksheet
        Get
            Return Neighbour(1)
        End Get
    End Property

    Public ReadOnly Property Previous As Worksheet
        Get
            Return Neighbour(-1)
        End Get
    End Property

    Private Function Neighbour(offset As Integer) As Worksheet
        Return Book.Sheet(Book.Xl.Worksheets.FirstOrDefault(Function(ws) ws.Position = Xl.Position + offset))
    End Function

    Public Sub Activate()
        Xl.SetTabActive()
        Book.Activate()
    End Sub

    Public Sub Calculate()
        Xl.RecalculateAllFormulas()
    End Sub

    Public Sub Copy(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        Place(before, after, True)
    End Sub

    Public Sub Move(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        Place(before, after, False)
    End Sub

    ' Copies the sheet (or moves it, unless keep) before the sheet given, else after the one given, else
    ' into a new workbook, and returns the sheet placed. A copy is named "Name (2)", "Name (3)", ...
    ' where its name is taken.
    Friend Function Place(before As Worksheet, after As Worksheet, keep As Boolean) As Worksheet
        Dim target = If(before, after)
        Dim book = If(target Is Nothing, App.NewBook(0), target.Book)
        Dim position = If(target Is Nothing, 1, target.Xl.Position + If(before Is Nothing, 1, 0))
        If Not keep AndAlso book Is Me.Book Then
            Xl.Position = position - If(Xl.Position < position, 1, 0)
            Return Me
        End If
        Dim name = If(book.Xl.Worksheets.Contains(Xl.Name), book.FreeName(Function(n) Xl.Name & " (" & n & ")", 2), Xl.Name)
        Dim placed = book.Sheet(Xl.CopyTo(book.Xl, name, position))
        If Not keep Then Delete()
        Return placed
    End Function

    Public Sub Delete()
        Xl.Delete()
    End Sub

    ' Saves the workbook, in the workbook formats that ClosedXML writes (xlsx, xlsm).
    Public Sub SaveAs(filename As String, Optional fileFormat As Object = Nothing, Optional password As Object = Nothing, Optional writeResPassword As Object = Nothing, Optional readOnlyRecommended As Object = Nothing, Optional createBackup As Object = Nothing, Optional addToMru As Object = Nothing, Optional textCodepage As Object = Nothing, Optional textVisualLayout As Object = Nothing, Optional local As Object = Nothing)
        If fileFormat IsNot Nothing AndAlso Not {51, 52}.Contains(CInt(fileFormat)) Then Throw New NotSupportedException("ClosedXML writes xlsx and xlsm only.")
        Book.SaveAs(filename)
    End Sub

    ' Selects this sheet too, or instead of the others (replace), which makes it the active one.
    Public Sub [Select](Optional replace As Boolean = True)
        If replace Then
            For Each ws In Book.Xl.Worksheets
                ws.TabSelected = False
            Next
            Activate()
        End If
        Xl.TabSelected = True
    End Sub

    ' A background picture shows on screen only.
    Public Sub SetBackgroundPicture(filename As String)
    End Sub

    ' Shows the rows that the autofilter hides.
    Public Sub ShowAllData()
        If Not Xl.AutoFilter.IsEnabled Then Return
        For Each row In Xl.AutoFilter.HiddenRows.ToList()
            row.WorksheetRow().Unhide()
        Next
    End Sub

    ' The data form is a dialog of the host's.
    Public Sub ShowDataForm()
    End Sub

    ' What printing shows of this sheet: its used cells as shown, a line a row, a tab between cells.
    Friend Function PrintedText() As String
        Dim used = Xl.RangeUsed()
        If used Is Nothing Then Return ""
        Return String.Concat(used.Rows().Select(Function(row) String.Join(vbTab, row.Cells().Select(AddressOf Global.Excel.Range.Shown)) & vbLf))
    End Function
End Class

Public Class Tab
    Inherits Colored
    Private ReadOnly Sheet As Worksheet

    Friend Sub New(sheet As Worksheet)
        MyBase.New(sheet.App, sheet.Book.Xl.Theme)
        Me.Sheet = sheet
    End Sub

    Protected Overrides Property Shade As XLColor
        Get
            Return Sheet.Xl.TabColor
        End Get
        Set(value As XLColor)
            Sheet.Xl.TabColor = value
        End Set
    End Property
End Class

' One colour as Excel reads and sets it (a font's, a tab's). Color is Excel's number
' red + 256 * green + 65536 * blue; ColorIndex counts from 1 in Excel's palette of 56, which ClosedXML
' holds as indexed colours 8 to 63; a theme colour is resolved through the workbook's theme.
Public MustInherit Class Colored
    Inherits Part
    Private ReadOnly Theme As IXLTheme

    Friend Sub New(app As Application, theme As IXLTheme)
        MyBase.New(app)
        Me.Theme = theme
    End Sub

    Protected MustOverride Property Shade As XLColor

    ' False when no colour is set, as for a tab.
    Public Property Color As Object
        Get
            If Not Shade.HasValue Then Return False
            Return Number(Shade)
        End Get
        Set(value As Object)
            Dim v = CInt(value)
            Shade = XLColor.FromArgb(v And 255, (v >> 8) And 255, (v >> 16) And 255)
        End Set
    End Property

    Private Function Number(shade As XLColor) As Integer
        Dim rgb = If(shade.ColorType = XLColorType.Theme, Theme.ResolveThemeColor(shade.ThemeColor), shade).Color
        Return rgb.R + 256 * rgb.G + 65536 * rgb.B
    End Function

    ' The nearest palette colour; xlColorIndexNone when no colour is set.
    Public Property ColorIndex As Integer
        Get
            If Not Shade.HasValue Then Return -4142
            Dim own = Number(Shade)
            Return Enumerable.Range(1, 56).OrderBy(Function(i) Distance(Number(XLColor.FromIndex(i + 7)), own)).First()
        End Get
        Set(value As Integer)
            Shade = XLColor.FromIndex(value + 7)
        End Set
    End Property

    Private Shared Function Distance(a As Integer, b As Integer) As Integer
        Return Enumerable.Range(0, 3).Sum(Function(i) (((a >> 8 * i) And 255) - ((b >> 8 * i) And 255)) ^ 2)
    End Function

    ' Excel counts dark 1, light 1, dark 2, light 2, accents from 1; XLThemeColor counts light 1, dark 1,
    ' light 2, dark 2, accents from 0. Raises unless a theme colour is set.
    Public Property ThemeColor As Integer
        Get
            Dim t = CInt(Shade.ThemeColor)
            Return If(t <= 3, (t Xor 1) + 1, t + 1)
        End Get
        Set(value As Integer)
            Shade = XLColor.FromTheme(CType(If(value <= 4, (value - 1) Xor 1, value - 1), XLThemeColor))
        End Set
    End Property

    ' ClosedXML tints theme colours only.
    Public Property TintAndShade As Double
        Get
            Return If(Shade.ColorType = XLColorType.Theme, Shade.ThemeTint, 0)
        End Get
        Set(value As Double)
            If Shade.ColorType = XLColorType.Theme Then Shade = XLColor.FromTheme(Shade.ThemeColor, value)
        End Set
    End Property
End Class
