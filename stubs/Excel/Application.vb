' Stand-in for Excel (Excel.Application), a whole host program that can't run here: the application and
' its workbook collection. It answers only the members that the MSOffice.Excel wrappers call; the
' workbooks themselves are held and computed by ClosedXML. What only Excel's screen, printer or user
' could show returns quietly.

<ProgId("Excel.Application")>
Public Class Application
    Private Const RunningKey As String = "RunningObject:Excel.Application"
    Friend ReadOnly Books As New List(Of Workbook)
    Friend ActiveBook As Workbook
    Private booksMade As Integer

    ' Registers itself as running, as Windows' running object table would (stubs/GetObject.vb).
    Public Sub New()
        AppDomain.CurrentDomain.SetData(RunningKey, Me)
    End Sub

    Public Property DisplayAlerts As Boolean = True
    Public Property SheetsInNewWorkbook As Integer = 3
    Public Property Visible As Boolean
    Public ReadOnly Property Name As String = "Microsoft Excel"
    Public ReadOnly Property Version As String = "14.0"
    Public ReadOnly Property Path As String = IO.Path.GetDirectoryName(GetType(Application).Assembly.Location)
    Public ReadOnly Property PathSeparator As String = IO.Path.DirectorySeparatorChar
    ' Nothing here keeps the stand-in busy.
    Public ReadOnly Property Ready As Boolean = True

    Public ReadOnly Property ActiveWorkbook As Workbook
        Get
            Return ActiveBook
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return ActiveBook?.ActiveSheet
        End Get
    End Property

    Public ReadOnly Property ActiveCell As Range
        Get
            Dim sheet = ActiveSheet
            If sheet Is Nothing Then Return Nothing
            Return New Range(sheet, {If(sheet.Xl.ActiveCell, sheet.Xl.Cell(1, 1)).AsRange()})
        End Get
    End Property

    Public ReadOnly Property Selection As Object
        Get
            Dim sheet = ActiveSheet
            If sheet Is Nothing OrElse sheet.Xl.SelectedRanges.Count = 0 Then Return ActiveCell
            Return New Range(sheet, sheet.Xl.SelectedRanges)
        End Get
    End Property

    ' The active workbook's sheets; all of them are worksheets here.
    Public ReadOnly Property Sheets As Sheets
        Get
            Return ActiveBook?.Worksheets
        End Get
    End Property

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return Sheets
        End Get
    End Property

    Public ReadOnly Property Workbooks As Workbooks
        Get
            Return New Workbooks(Me)
        End Get
    End Property

    ' A new workbook, BookN, with the given number of worksheets, or the one given; it becomes active.
    Friend Function NewBook(sheetCount As Integer) As Workbook
        Dim xl As New XLWorkbook()
        For i = 1 To sheetCount
            xl.AddWorksheet("Sheet" & i)
        Next
        Return NewBook(xl)
    End Function

    Friend Function NewBook(xl As XLWorkbook) As Workbook
        booksMade += 1
        Return Adopt(New Workbook(Me, xl, "", "Book" & booksMade))
    End Function

    Friend Function Adopt(book As Workbook) As Workbook
        Books.Add(book)
        ActiveBook = book
        Return book
    End Function

    ' ClosedXML computes a formula when its value is read; these compute every formula again now.
    Public Sub Calculate()
        For Each book In Books
            book.Xl.RecalculateAllFormulas()
        Next
    End Sub

    Public Sub CalculateFull()
        Calculate()
    End Sub

    Public Sub CalculateFullRebuild()
        Calculate()
    End Sub

    ' Double-clicking and undoing act on what a user did on screen: there is none here.
    Public Sub DoubleClick()
    End Sub

    Public Sub Undo()
    End Sub

    ' Computes the worksheet functions that ClosedXML knows; the old macro sheet functions are not here.
    Public Function ExecuteExcel4Macro(macro As String) As Object
        Return XLWorkbook.EvaluateExpr(macro)
    End Function

    ' The file dialogs are Mono's Windows Forms ones. A cancelled dialog gives False.
    Public Function GetOpenFilename(Optional fileFilter As String = "", Optional filterIndex As Integer = 1, Optional title As String = "", Optional buttonText As String = "", Optional multiSelect As Boolean = False) As Object
        Using dialog As New System.Windows.Forms.OpenFileDialog With {.Filter = DialogFilter(fileFilter), .FilterIndex = filterIndex, .Title = title, .Multiselect = multiSelect}
            If dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
            Return If(multiSelect, dialog.FileNames, CObj(dialog.FileName))
        End Using
    End Function

    Public Function GetSaveAsFilename(Optional initialFilename As String = "", Optional fileFilter As String = "", Optional filterIndex As Integer = 1, Optional title As String = "", Optional buttonText As String = "") As Object
        Using dialog As New System.Windows.Forms.SaveFileDialog With {.FileName = initialFilename, .Filter = DialogFilter(fileFilter), .FilterIndex = filterIndex, .Title = title}
            If dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
            Return dialog.FileName
        End Using
    End Function

    ' Shows the Open dialog and opens the workbook chosen.
    Public Function FindFile() As Boolean
        Dim chosen = GetOpenFilename()
        If TypeOf chosen Is Boolean Then Return False
        Workbooks.Open(chosen)
        Return True
    End Function

    ' Excel's filter is "description,pattern,..."; the dialog's is "description|pattern|...".
    Private Shared Function DialogFilter(filter As String) As String
        If filter = "" Then filter = "All Files (*.*),*.*"
        Return String.Join("|", filter.Split(","c).Select(Function(part) part.Trim()))
    End Function

    ' Closes every workbook without saving and stops being the running instance.
    Public Sub Quit()
        Workbooks.Close()
        If AppDomain.CurrentDomain.GetData(RunningKey) Is Me Then AppDomain.CurrentDomain.SetData(RunningKey, Nothing)
    End Sub

    ' Saves the active workbook, under the name given if there is one.
    Public Sub Save(Optional filename As String = Nothing)
        If filename Is Nothing Then
            ActiveBook.Save()
        Else
            ActiveBook.SaveAs(filename)
        End If
    End Sub

    ' A workspace lists the open workbooks, one full name a line.
    Public Sub SaveWorkspace(Optional filename As String = "resume.xlw")
        IO.File.WriteAllLines(filename, Books.Select(Function(book) book.FullName))
    End Sub

    Public Function Wait(time As Date) As Boolean
        Do While Date.Now < time
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function
End Class

' Every stand-in object but the application knows the application it belongs to.
Public MustInherit Class Part
    Friend ReadOnly App As Application

    Friend Sub New(app As Application)
        Me.App = app
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return App
        End Get
    End Property
End Class

Public Class Workbooks
    Inherits Part

    Friend Sub New(app As Application)
        MyBase.New(app)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return App.Books.Count
        End Get
    End Property

    ' By position from 1, or by name.
    Public ReadOnly Property Item(index As Object) As Workbook
        Get
            If TypeOf index Is String Then Return App.Books.First(Function(book) String.Equals(book.Name, index, StringComparison.OrdinalIgnoreCase))
            Return App.Books(CInt(index) - 1)
        End Get
    End Property

    ' With no template, SheetsInNewWorkbook worksheets; with a file name, a new workbook holding what
    ' that file holds; with an XlWBATemplate, one sheet of that type (only worksheets are held here).
    Public Function Add(Optional template As Object = Nothing) As Workbook
        If template Is Nothing Then Return App.NewBook(App.SheetsInNewWorkbook)
        If TypeOf template Is String Then Return App.NewBook(New XLWorkbook(CStr(template)))
        If CInt(template) <> -4167 Then Throw New NotSupportedException("Only worksheets are held here.")
        Return App.NewBook(1)
    End Function

    ' Closes every workbook without saving.
    Public Sub Close()
        For Each book In App.Books
            book.Xl.Dispose()
        Next
        App.Books.Clear()
        App.ActiveBook = Nothing
    End Sub

    ' Reads a real .xlsx. Of the options only readOnly has a meaning here.
    Public Function Open(filename As String, Optional updateLinks As Object = Nothing, Optional [readOnly] As Boolean = False, Optional format As Object = Nothing, Optional password As Object = Nothing, Optional writeResPassword As Object = Nothing, Optional ignoreReadOnlyRecommended As Object = Nothing, Optional origin As Object = Nothing, Optional delimiter As Object = Nothing, Optional editable As Object = Nothing, Optional notify As Object = Nothing, Optional converter As Object = Nothing, Optional addToMru As Object = Nothing, Optional local As Object = Nothing, Optional corruptLoad As Object = Nothing) As Workbook
        Dim path = IO.Path.GetFullPath(filename)
        Dim book = App.Adopt(New Workbook(App, New XLWorkbook(path), path, ""))
        book.IsReadOnly = [readOnly]
        Return book
    End Function
End Class
