' Wraps a late-bound Excel application COM object, held in the Tag inherited from ComObject, so
' callers can drive Excel without compile-time interop types. ConnectToNew starts a new instance
' and Connect attaches to a running one. The constructor is Friend, so outside the assembly these
' two are the entry points. Every member forwards to Tag and is resolved at run time.
' Object-valued properties other than Selection return Nothing when Excel does, and otherwise wrap
' the result in a fresh wrapper on every read, so two reads never give the same wrapper instance.
Namespace MSOffice.Excel
Public Class Application
    Inherits ComObject
    ''' <summary>
    ''' Friend, so only code in this assembly can wrap an arbitrary object; the base class stores
    ''' the COM reference.
    ''' </summary>
    Friend Sub New(app As Object)
        MyBase.New(app)
    End Sub

    Public Shared Function ConnectToNew() As Application
        ' CreateObject launches a new Excel process through the Excel.Application ProgID; the
        ' result is wrapped unless it is Nothing.
        Dim app As Object = CreateObject("Excel.Application")
        If app Is Nothing Then Return Nothing
        Return New Application(app)
    End Function

    Public Shared Function Connect() As Application
        ' With the path argument omitted, GetObject returns the already running Excel instance
        ' instead of starting one.
        Dim app As Object = GetObject(, "Excel.Application")
        If app Is Nothing Then Return Nothing
        Return New Application(app)
    End Function

    Public ReadOnly Property ActiveCell As Range
        Get
            ' Each read wraps whatever cell is active at that moment, so the result follows
            ' Excel's current state and is not cached.
            Dim range As Object = Me.Tag.ActiveCell
            If range Is Nothing Then Return Nothing
            Return New Range(range)
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Dim worksheet As Object = Me.Tag.ActiveSheet
            If worksheet Is Nothing Then Return Nothing
            Return New Worksheet(worksheet)
        End Get
    End Property

    Public ReadOnly Property ActiveWorkbook As Workbook
        Get
            Dim workbook As Object = Me.Tag.ActiveWorkbook
            If workbook Is Nothing Then Return Nothing
            Return New Workbook(workbook)
        End Get
    End Property

    Public Property DisplayAlerts As Boolean
        Get
            Return Me.Tag.DisplayAlerts
        End Get
        Set(value As Boolean)
            Me.Tag.DisplayAlerts = value
        End Set
    End Property

    Public ReadOnly Property Name As String
        Get
            Return Me.Tag.Name
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return Me.Tag.Path
        End Get
    End Property

    Public ReadOnly Property PathSeparator As String
        Get
            Return Me.Tag.PathSeparator
        End Get
    End Property

    Public ReadOnly Property Ready As Boolean
        Get
            Return Me.Tag.Ready
        End Get
    End Property

    Public Overridable ReadOnly Property Selection As Object
        Get
            ' Handed back as the raw COM object, because what Selection returns depends on what is
            ' selected in Excel.
            Return Me.Tag.Selection
        End Get
    End Property

    Public ReadOnly Property Sheets As Sheets
        Get
            Dim sheetsObj As Object = Me.Tag.Sheets
            If sheetsObj Is Nothing Then Return Nothing
            Return New Sheets(sheetsObj)
        End Get
    End Property

    Public Property SheetsInNewWorkbook As Integer
        Get
            Return Me.Tag.SheetsInNewWorkbook
        End Get
        Set(value As Integer)
            Me.Tag.SheetsInNewWorkbook = value
        End Set
    End Property

    Public ReadOnly Property Version As String
        Get
            Return Me.Tag.Version
        End Get
    End Property

    Public Property Visible As Boolean
        Get
            Return Me.Tag.Visible
        End Get
        Set(value As Boolean)
            Me.Tag.Visible = value
        End Set
    End Property

    Public ReadOnly Property Workbooks As Workbooks
        Get
            Dim workbooksObj As Object = Me.Tag.Workbooks
            If workbooksObj Is Nothing Then Return Nothing
            Return New Workbooks(workbooksObj)
        End Get
    End Property

    ''' <summary>
    ''' Holds only worksheets, exposed through the Worksheets wrapper, which also prints them.
    ''' </summary>
    Public ReadOnly Property Worksheets As Worksheets
        Get
            Dim worksheetsObj As Object = Me.Tag.Worksheets
            If worksheetsObj Is Nothing Then Return Nothing
            Return New Worksheets(worksheetsObj)
        End Get
    End Property

    Public Sub Calculate()
        Me.Tag.Calculate()
    End Sub

    Public Sub CalculateFull()
        Me.Tag.CalculateFull()
    End Sub

    Public Sub CalculateFullRebuild()
        Me.Tag.CalculateFullRebuild()
    End Sub

    Public Sub DoubleClick()
        Me.Tag.DoubleClick()
    End Sub

    Public Function ExecuteExcel4Macro(strMacro As String) As Object
        Return Me.Tag.ExecuteExcel4Macro(strMacro)
    End Function

    Public Function FindFile() As Boolean
        Return Me.Tag.FindFile()
    End Function

    Public Function GetOpenFilename(Optional fileFilter As String = "", Optional filterIndex As Integer = 1, Optional title As String = "", Optional buttonText As String = "", Optional multiSelect As Boolean = False) As String
        Dim openFilename As Object = Me.Tag.GetOpenFilename(fileFilter, filterIndex, title, buttonText, multiSelect)
        ' Excel returns False when the dialog is cancelled, and an array when multiSelect is True;
        ' neither passes the String test, so both become "", for example Cancel gives False and
        ' then "".
        Return If(TypeOf openFilename Is String, openFilename, "")
    End Function

    Public Function GetSaveAsFilename(Optional initialFilename As String = "", Optional fileFilter As String = "", Optional filterIndex As Integer = 1, Optional title As String = "", Optional buttonText As String = "") As String
        Dim saveAsFilename As Object = Me.Tag.GetSaveAsFilename(initialFilename, fileFilter, filterIndex, title, buttonText)
        ' Uses the same mapping as GetOpenFilename: a cancelled dialog yields False, which is not
        ' a String, so the caller gets "".
        Return If(TypeOf saveAsFilename Is String, saveAsFilename, "")
    End Function

    Public Sub Quit()
        Me.Tag.Quit()
    End Sub

    Public Sub Save(Optional filename As String = "")
        ' A null, empty or whitespace name such as "  " calls Save with no argument; any other
        ' text is passed to Excel as the file name.
        If String.IsNullOrWhiteSpace(filename) Then
            Me.Tag.Save()
        Else
            Me.Tag.Save(filename)
        End If
    End Sub

    <Obsolete("此对象、成员或枚举已被弃用并且不适合在您的代码中使用。")>
    Public Sub SaveWorkspace(Optional filename As String = "")
        ' Chooses between the two calls on the file name in the same way Save does.
        If String.IsNullOrWhiteSpace(filename) Then
            Me.Tag.SaveWorkspace()
        Else
            Me.Tag.SaveWorkspace(filename)
        End If
    End Sub

    Public Sub Undo()
        Me.Tag.Undo()
    End Sub

    Public Function Wait(time As DateTime) As Boolean
        ' Excel's Wait pauses until the given time, and its Boolean result is passed through
        ' unchanged.
        Return Me.Tag.Wait(time)
    End Function
End Class
End Namespace
