' Stand-in for Excel (Excel.Application): a workbook, held by ClosedXML, and its sheets. Only the members
' that the MSOffice.Excel wrappers call.

Public Class Workbook
    Inherits Part
    Friend Xl As XLWorkbook
    ' The file it was read from or last saved as; "" until then.
    Friend FullPath As String
    Friend IsReadOnly As Boolean
    Private ReadOnly Title As String
    Private ReadOnly Wrappers As New Dictionary(Of IXLWorksheet, Worksheet)

    Friend Sub New(app As Application, xl As XLWorkbook, fullPath As String, title As String)
        MyBase.New(app)
        Me.Xl = xl
        Me.FullPath = fullPath
        Me.Title = title
    End Sub

    ' Kept as given: ClosedXML writes no encrypted files.
    Public Property Password As String = ""
    Public Property WritePassword As String = ""
    Public Property Saved As Boolean = True

    Public ReadOnly Property [ReadOnly] As Boolean
        Get
            Return IsReadOnly
        End Get
    End Property

    Public Property Author As String
        Get
            Return Xl.Properties.Author
        End Get
        Set(value As String)
            Xl.Properties.Author = value
        End Set
    End Property

    Public ReadOnly Property FullName As String
        Get
            Return If(FullPath = "", Title, FullPath)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(FullName)
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return If(FullPath = "", "", IO.Path.GetDirectoryName(FullPath))
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return Sheet(If(Xl.Worksheets.FirstOrDefault(Function(ws) ws.TabActive), Xl.Worksheets.FirstOrDefault()))
        End Get
    End Property

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return New Sheets(Me)
        End Get
    End Property

    ' The one stand-in object for a ClosedXML sheet (it holds the sheet's callouts).
    Friend Function Sheet(ws As IXLWorksheet) As Worksheet
        If ws Is Nothing Then Return Nothing
        Dim found As Worksheet = Nothing
        If Not Wrappers.TryGetValue(ws, found) Then
            found = New Worksheet(Me, ws)
            Wrappers.Add(ws, found)
        End If
        Return found
    End Function

    ' The first sheet name that the given numbering makes and no sheet has.
    Friend Function FreeName(numbered As Func(Of Integer, String), first As Integer) As String
        Dim n = first
        Do While Xl.Worksheets.Contains(numbered(n))
            n += 1
        Loop
        Return numbered(n)
    End Function

    Public Sub Activate()
        App.ActiveBook = Me
    End Sub

    ' Favourites, theme files, shared workbooks and external data belong to the host alone.
    Public Sub AddToFavorites()
    End Sub

    Public Sub ApplyTheme(filename As String)
    End Sub

    Public Sub MergeWorkbook(filename As String)
    End Sub

    Public Sub RefreshAll()
    End Sub

    Public Sub UnprotectSharing(Optional sharingPassword As String = "")
    End Sub

    ' Nothing here is checked out from a server.
    Public Function CanCheckIn() As Boolean
        Return False
    End Function

    ' Locks the structure, with no password when it is ""; ClosedXML raises when Unprotect is given
    ' another password.
    Public Sub Protect(Optional password As String = "")
        Xl.Protect(password)
    End Sub

    Public Sub Unprotect(Optional password As String = "")
        Xl.Unprotect(password)
    End Sub

    Public Sub Save()
        SaveAs()
    End Sub

    ' With no name, under its own (BookN in the current folder until first saved).
    Public Sub SaveAs(Optional filename As String = Nothing)
        FullPath = Write(filename)
        Saved = True
    End Sub

    Public Sub SaveCopyAs(Optional filename As String = Nothing)
        Write(filename)
    End Sub

    ' A name without an extension gets .xlsx, as Excel gives it.
    Private Function Write(filename As String) As String
        Dim target = IO.Path.GetFullPath(If(filename, FullName))
        If IO.Path.GetExtension(target) = "" Then target &= ".xlsx"
        Xl.SaveAs(target)
        Return target
    End Function

    ' A read-only workbook is read again from its file.
    Public Sub UpdateFromFile()
        If IsReadOnly Then
            Xl = New XLWorkbook(FullPath)
            Wrappers.Clear()
        End If
    End Sub
End Class

' A workbook's sheets, Excel's Sheets and Worksheets alike: only worksheets are held here.
Public Class Sheets
    Inherits Part
    Private ReadOnly Book As Workbook

    Friend Sub New(book As Workbook)
        MyBase.New(book.App)
        Me.Book = book
    End Sub

    Private ReadOnly Property All As List(Of Worksheet)
        Get
            Return Book.Xl.Worksheets.OrderBy(Function(ws) ws.Position).Select(AddressOf Book.Sheet).ToList()
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Book.Xl.Worksheets.Count
        End Get
    End Property

    ' By position from 1, or by name.
    Public ReadOnly Property Item(index As Object) As Worksheet
        Get
            Return Book.Sheet(If(TypeOf index Is String, Book.Xl.Worksheet(CStr(index)), Book.Xl.Worksheet(CInt(index))))
        End Get
    End Property

    Public Property Visible As Object
        Get
            Return All(0).Visible
        End Get
        Set(value As Object)
            All.ForEach(Sub(sheet) sheet.Visible = value)
        End Set
    End Property

    ' Before the sheet given, else after the one given, else before the active sheet. The last sheet
    ' added becomes active and is returned.
    Public Function Add(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing, Optional count As Integer = 1, Optional type As Integer = -4167) As Worksheet
        If type <> -4167 Then Throw New NotSupportedException("Only worksheets are held here.")
        Dim position = If(before, If(after, Book.ActiveSheet)).Xl.Position + If(before Is Nothing AndAlso after IsNot Nothing, 1, 0)
        Dim added As Worksheet = Nothing
        For i = 1 To count
            added = Book.Sheet(Book.Xl.Worksheets.Add(Book.FreeName(Function(n) "Sheet" & n, 1), position))
        Next
        added.Activate()
        Return added
    End Function

    ' Every sheet in turn, keeping their order: before the sheet given, else after it, else into one new
    ' workbook.
    Public Sub Copy(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        Place(before, after, True)
    End Sub

    Public Sub Move(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        Place(before, after, False)
    End Sub

    Private Sub Place(before As Worksheet, after As Worksheet, keep As Boolean)
        For Each sheet In All
            Dim placed = sheet.Place(before, after, keep)
            If before Is Nothing Then after = placed
        Next
    End Sub

    Public Sub Delete()
        All.ForEach(Sub(sheet) sheet.Delete())
    End Sub

    Public Sub [Select](Optional replace As Boolean = True)
        For Each sheet In All
            sheet.Select(replace)
            replace = False
        Next
    End Sub

    ' Each visible sheet prints as one page: its used cells as shown, a line a row, a tab between
    ' cells. Pages from..to (with no to, to the last) go to the printer, which is not here, or with
    ' printToFile to the file named.
    Public Sub PrintOut(Optional from As Integer = 1, Optional [to] As Object = Nothing, Optional copies As Integer = 1, Optional preview As Boolean = False, Optional activePrinter As String = "", Optional printToFile As Boolean = False, Optional collate As Boolean = False, Optional prToFileName As String = "")
        Dim first = Math.Max(from, 1)
        Dim pages = All.Where(Function(sheet) sheet.Xl.Visibility = XLWorksheetVisibility.Visible).Skip(first - 1)
        If [to] IsNot Nothing Then pages = pages.Take(CInt([to]) - first + 1)
        Dim text = String.Concat(pages.Select(Function(sheet) sheet.PrintedText()))
        If printToFile Then IO.File.WriteAllText(prToFileName, text)
    End Sub

    ' Print areas are not held here, so there are none to ignore.
    Public Sub PrintOutEx(Optional from As Integer = 1, Optional [to] As Object = Nothing, Optional copies As Integer = 1, Optional preview As Boolean = False, Optional activePrinter As String = "", Optional printToFile As Boolean = False, Optional collate As Boolean = False, Optional prToFileName As String = "", Optional ignorePrintAreas As Boolean = False)
        PrintOut(from, [to], copies, preview, activePrinter, printToFile, collate, prToFileName)
    End Sub

    ' A preview is a window of the host's.
    Public Sub PrintPreview(Optional enableChanges As Boolean = True)
    End Sub
End Class
