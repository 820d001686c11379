' Wraps Excel worksheet, font and sheet-tab COM objects in typed classes that forward each
' property and method to the late-bound object held in Tag. Object-valued getters put the COM
' result into a new wrapper (Application, Range, Shapes, Tab, Worksheet), or return Nothing when
' the COM side yields Nothing. Callers can therefore walk from a sheet to its ranges, neighbours
' and tab without touching raw COM. Scalar and enum members convert the late-bound value to the
' declared type on the way out and pass values straight through on the way in. Colours cross the
' boundary as OLE integers and are turned into System.Drawing.Color by ColorTranslator.
Namespace MSOffice.Excel
''' <summary>
''' Wrappers are built around an existing COM sheet through the Friend constructor, so code outside
''' this assembly cannot create one directly. Each getter makes a fresh wrapper, so two reads of the
''' same member give different instances that refer to the same COM object.
''' </summary>
Public Class Worksheet
    Inherits ComObject
#Region "Constructor"
    Friend Sub New(worksheet As Object)
        MyBase.New(worksheet)
    End Sub
#End Region

    Public ReadOnly Property Application As Application
        Get
            ' The Nothing check returns Nothing rather than a wrapper around Nothing. Cells,
            ' Columns, Rows, UsedRange, Shapes, Tab, Next and Previous all follow the same
            ' pattern.
            Dim comApp = Tag.Application
            If comApp Is Nothing Then
                Return Nothing
            Else
                Return New Application(comApp)
            End If
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Dim comRange = Tag.Cells
            If comRange Is Nothing Then
                Return Nothing
            Else
                Return New Range(comRange)
            End If
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Dim comRange = Tag.Columns
            If comRange Is Nothing Then
                Return Nothing
            Else
                Return New Range(comRange)
            End If
        End Get
    End Property

    Public Property DisplayRightToLeft As Boolean
        Get
            Return Tag.DisplayRightToLeft
        End Get
        Set(value As Boolean)
            Tag.DisplayRightToLeft = value
        End Set
    End Property

    Public Overridable Property Name As String
        Get
            Return Tag.Name
        End Get
        Set(value As String)
            Tag.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Gives the following sheet in the workbook's order, or Nothing when COM reports none;
    ''' CopyToAfter relies on this to find the copy it has just made.
    ''' </summary>
    Public ReadOnly Property [Next] As Worksheet
        Get
            Dim comWorksheet = Tag.[Next]
            If comWorksheet Is Nothing Then
                Return Nothing
            Else
                Return New Worksheet(comWorksheet)
            End If
        End Get
    End Property

    Public ReadOnly Property Previous As Worksheet
        Get
            Dim comWorksheet = Tag.Previous
            If comWorksheet Is Nothing Then
                Return Nothing
            Else
                Return New Worksheet(comWorksheet)
            End If
        End Get
    End Property

    ''' <summary>
    ''' As the Default property, this lets callers write sheet("A1") or sheet("A1", "C3"). A cell2
    ''' that is empty, Nothing or only whitespace is treated as absent, so sheet("B2", " ") calls
    ''' Tag.Range("B2") with one argument. sheet("A1", "C3") sends both corners.
    ''' </summary>
    Default Public ReadOnly Property Range(cell1 As String, Optional cell2 As String = "") As Range
        Get
            ' Declared without a type, so it holds whatever the late-bound call returns.
            Dim comRange
            If String.IsNullOrWhiteSpace(cell2) Then
                comRange = Tag.Range(cell1)
            Else
                comRange = Tag.Range(cell1, cell2)
            End If
            If comRange Is Nothing Then
                Return Nothing
            Else
                Return New Range(comRange)
            End If
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Dim comRange = Tag.Rows
            If comRange Is Nothing Then
                Return Nothing
            Else
                Return New Range(comRange)
            End If
        End Get
    End Property

    Public ReadOnly Property Shapes As Shapes
        Get
            Dim comShapes = Tag.Shapes
            If comShapes Is Nothing Then
                Return Nothing
            Else
                Return New Shapes(comShapes)
            End If
        End Get
    End Property

    Public ReadOnly Property StandardHeight As Double
        Get
            Return Tag.StandardHeight
        End Get
    End Property

    Public Property StandardWidth As Double
        Get
            Return Tag.StandardWidth
        End Get
        Set(value As Double)
            Tag.StandardWidth = value
        End Set
    End Property

    Public ReadOnly Property Tab As Tab
        Get
            Dim comTab = Tag.Tab
            If comTab Is Nothing Then
                Return Nothing
            Else
                Return New Tab(comTab)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The late-bound value is converted to the enum on return, with no check that it is a defined
    ''' member.
    ''' </summary>
    Public ReadOnly Property Type As XlSheetType
        Get
            Return Tag.Type
        End Get
    End Property

    Public ReadOnly Property UsedRange As Range
        Get
            Dim comRange = Tag.UsedRange
            If comRange Is Nothing Then
                Return Nothing
            Else
                Return New Range(comRange)
            End If
        End Get
    End Property

    Public Property Visible As XlSheetVisibility
        Get
            Return Tag.Visible
        End Get
        Set(value As XlSheetVisibility)
            Tag.Visible = value
        End Set
    End Property

    Public Sub Activate()
        Tag.Activate()
    End Sub

    Public Sub Calculate()
        Tag.Calculate()
    End Sub

    ''' <summary>
    ''' Copies this sheet to just after `after`, which defaults to this sheet. It returns the sheet
    ''' that then follows `after`, which is the new copy.
    ''' </summary>
    Public Function CopyToAfter(Optional after As Worksheet = Nothing) As Worksheet
        If after Is Nothing Then after = Me

        ' The empty first argument omits Before, so After alone places the copy.
        Tag.Copy(, after.Tag)
        Return after.[Next]
    End Function

    ''' <summary>
    ''' Before takes precedence, so when both are given, after is ignored. When neither is given,
    ''' the COM method is called with no arguments and Excel decides the placement.
    ''' </summary>
    Public Sub Copy(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        If before IsNot Nothing Then
            Tag.Copy(before.Tag)
        ElseIf after IsNot Nothing Then
            Tag.Copy(, after.Tag)
        Else
            Tag.Copy()
        End If
    End Sub

    Public Sub Delete()
        Tag.Delete()
    End Sub

    ''' <summary>
    ''' Uses the same precedence as Copy: before wins over after, and when neither is given the COM
    ''' call gets no arguments.
    ''' </summary>
    Public Sub Move(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        If before IsNot Nothing Then
            Tag.Move(before.Tag)
        ElseIf after IsNot Nothing Then
            Tag.Move(, after.Tag)
        Else
            Tag.Move()
        End If
    End Sub

    ''' <summary>
    ''' Sends every option positionally, defaults included. The two empty slots skip the eighth and
    ''' ninth COM parameters so that local lands in the tenth position. fileFormat defaults to
    ''' xlExcel8 here rather than to whatever Excel would choose.
    ''' </summary>
    Public Overloads Sub SaveAs(filename As String, Optional fileFormat As XlFileFormat = XlFileFormat.xlExcel8, Optional password As String = "", Optional writeResPassword As String = "", Optional readOnlyRecommended As Boolean = False, Optional createBackup As Boolean = False, Optional addToMru As Boolean = False, Optional local As Boolean = False)
        Tag.SaveAs(filename, fileFormat, password, writeResPassword, readOnlyRecommended, createBackup, addToMru, , , local)
    End Sub

    ''' <summary>
    ''' Passes only the file name and leaves every other option to the COM method's own defaults,
    ''' which can differ from those of the longer overload.
    ''' </summary>
    Public Overloads Sub SaveAs(filename As String)
        Tag.SaveAs(filename)
    End Sub

    ''' <summary>
    ''' replace is always sent, so leaving it at its default still passes False explicitly rather
    ''' than omitting it.
    ''' </summary>
    Public Sub [Select](Optional replace As Boolean = False)
        Tag.[Select](replace)
    End Sub

    Public Sub SetBackgroundPicture(filename As String)
        Tag.SetBackgroundPicture(filename)
    End Sub

    Public Sub ShowAllData()
        Tag.ShowAllData()
    End Sub

    Public Sub ShowDataForm()
        Tag.ShowDataForm()
    End Sub

End Class

''' <summary>
''' Uses the same wrapper pattern as Worksheet, applied to a font. Each property reads or writes the
''' COM font directly, so a change is seen by anything else holding that font.
''' </summary>
Public Class Font
    Inherits ComObject
#Region "Constructor"
    Friend Sub New(font As Object)
        MyBase.New(font)
    End Sub
#End Region

    Public ReadOnly Property Application As Application
        Get
            Dim comApp = Tag.Application
            If comApp Is Nothing Then
                Return Nothing
            Else
                Return New Application(comApp)
            End If
        End Get
    End Property

    Public Property Background As XlBackground
        Get
            Return Tag.Background
        End Get
        Set(value As XlBackground)
            Tag.Background = value
        End Set
    End Property

    Public Property Bold As Boolean
        Get
            Return Tag.Bold
        End Get
        Set(value As Boolean)
            Tag.Bold = value
        End Set
    End Property

    ''' <summary>
    ''' The COM value is an OLE colour, red + 256 * green + 65536 * blue; ColorTranslator converts it
    ''' both ways.
    ''' </summary>
    Public Property Color As System.Drawing.Color
        Get
            ' For example, an OLE value of 33023 is 255 + 128 * 256, which FromOle reads as red
            ' 255, green 128, blue 0; ToOle turns that colour back into 33023.
            Return Drawing.ColorTranslator.FromOle(Tag.Color)
        End Get
        Set(value As System.Drawing.Color)
            Tag.Color = Drawing.ColorTranslator.ToOle(value)
        End Set
    End Property

    Public Property ColorIndex As Integer
        Get
            Return Tag.ColorIndex
        End Get
        Set(value As Integer)
            Tag.ColorIndex = value
        End Set
    End Property

    Public Property FontStyle As String
        Get
            Return Tag.FontStyle
        End Get
        Set(value As String)
            Tag.FontStyle = value
        End Set
    End Property

    Public Property Italic As Boolean
        Get
            Return Tag.Italic
        End Get
        Set(value As Boolean)
            Tag.Italic = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return Tag.Name
        End Get
        Set(value As String)
            Tag.Name = value
        End Set
    End Property

    Public Property Size As Double
        Get
            Return Tag.Size
        End Get
        Set(value As Double)
            Tag.Size = value
        End Set
    End Property

    Public Property Strikethrough As Boolean
        Get
            Return Tag.Strikethrough
        End Get
        Set(value As Boolean)
            Tag.Strikethrough = value
        End Set
    End Property

    Public Property Subscript As Boolean
        Get
            Return Tag.Subscript
        End Get
        Set(value As Boolean)
            Tag.Subscript = value
        End Set
    End Property

    Public Property Superscript As Boolean
        Get
            Return Tag.Superscript
        End Get
        Set(value As Boolean)
            Tag.Superscript = value
        End Set
    End Property

    Public Property ThemeColor As XlThemeColor
        Get
            Return Tag.ThemeColor
        End Get
        Set(value As XlThemeColor)
            Tag.ThemeColor = value
        End Set
    End Property

    Public Property ThemeFont As XlThemeFont
        Get
            Return Tag.ThemeFont
        End Get
        Set(value As XlThemeFont)
            Tag.ThemeFont = value
        End Set
    End Property

    Public Property TintAndShade As Double
        Get
            Return Tag.TintAndShade
        End Get
        Set(value As Double)
            Tag.TintAndShade = value
        End Set
    End Property

    Public Property Underline As XlUnderlineStyle
        Get
            Return Tag.Underline
        End Get
        Set(value As XlUnderlineStyle)
            Tag.Underline = value
        End Set
    End Property

End Class

''' <summary>
''' Wraps a sheet's tab as returned by Worksheet.Tab, exposing only its colour settings and the
''' owning Application.
''' </summary>
Public Class Tab
    Inherits ComObject
#Region "Constructor"
    Friend Sub New(tab As Object)
        MyBase.New(tab)
    End Sub
#End Region

    Public ReadOnly Property Application As Application
        Get
            Dim comApp = Tag.Application
            If comApp Is Nothing Then
                Return Nothing
            Else
                Return New Application(comApp)
            End If
        End Get
    End Property

    ''' <summary>
    ''' This uses the same OLE colour conversion as Font.Color.
    ''' </summary>
    Public Property Color As System.Drawing.Color
        Get
            Return Drawing.ColorTranslator.FromOle(Tag.Color)
        End Get
        Set(value As System.Drawing.Color)
            Tag.Color = Drawing.ColorTranslator.ToOle(value)
        End Set
    End Property

    Public Property ColorIndex As Integer
        Get
            Return Tag.ColorIndex
        End Get
        Set(value As Integer)
            Tag.ColorIndex = value
        End Set
    End Property

    Public Property ThemeColor As XlThemeColor
        Get
            Return Tag.ThemeColor
        End Get
        Set(value As XlThemeColor)
            Tag.ThemeColor = value
        End Set
    End Property

    Public Property TintAndShade As Double
        Get
            Return Tag.TintAndShade
        End Get
        Set(value As Double)
            Tag.TintAndShade = value
        End Set
    End Property

End Class

End Namespace
