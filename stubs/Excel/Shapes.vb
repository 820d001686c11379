' Stand-in for Excel (Excel.Application): a sheet's shapes. Pictures are held by ClosedXML and saved
' with the workbook; callouts are held by the stand-in only (ClosedXML writes no drawn shapes). Only the
' members that the MSOffice.Excel wrappers call.

Public Class Shapes
    Inherits Part
    Private ReadOnly Sheet As Worksheet

    Friend Sub New(sheet As Worksheet)
        MyBase.New(sheet.App)
        Me.Sheet = sheet
    End Sub

    ' The pictures, then the callouts.
    Private Function All() As List(Of Shape)
        Return Sheet.Xl.Pictures.Select(Function(picture) New Shape(App, picture)).Concat(Sheet.Callouts).ToList()
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return All().Count
        End Get
    End Property

    ' By position from 1, or by name.
    Public Function Item(index As Object) As Shape
        If TypeOf index Is String Then Return All().First(Function(shape) shape.Name = CStr(index))
        Return All()(CInt(index) - 1)
    End Function

    ' The shapes of one index or of an array of them, of which the library reads nothing.
    Public ReadOnly Property Range(index As Object) As ShapeRange
        Get
            Return New ShapeRange(App)
        End Get
    End Property

    Public Function AddCallout(type As Integer, left As Single, top As Single, width As Single, height As Single) As Shape
        Dim callout As New Shape(App, "Callout " & (Sheet.Callouts.Count + 1))
        Sheet.Callouts.Add(callout)
        Return callout
    End Function

    ' Place and size in points (ClosedXML's are pixels, 96 to the inch). A size of -1 keeps the
    ' picture's own: both, or the one that keeps its proportions. The picture is always embedded.
    Public Function AddPicture(filename As String, linkToFile As Integer, saveWithDocument As Integer, left As Double, top As Double, Optional width As Double = -1, Optional height As Double = -1) As Shape
        Dim picture = Sheet.Xl.AddPicture(filename).MoveTo(Pixels(left), Pixels(top))
        If width <> -1 OrElse height <> -1 Then
            Dim ratio = picture.OriginalWidth / picture.OriginalHeight
            picture.WithSize(If(width = -1, Pixels(height) * ratio, Pixels(width)), If(height = -1, Pixels(width) / ratio, Pixels(height)))
        End If
        Return New Shape(App, picture)
    End Function

    ' Compression is for the file Excel writes; ClosedXML stores the picture as it is.
    Public Function AddPicture2(filename As String, linkToFile As Integer, saveWithDocument As Integer, left As Single, top As Single, width As Single, height As Single, Optional compress As Integer = -1) As Shape
        Return AddPicture(filename, linkToFile, saveWithDocument, left, top, width, height)
    End Function

    Private Shared Function Pixels(points As Double) As Integer
        Return CInt(points * 4 / 3)
    End Function
End Class

' A picture or a callout.
Public Class Shape
    Inherits Part
    Friend ReadOnly Name As String

    Friend Sub New(app As Application, picture As ClosedXML.Excel.Drawings.IXLPicture)
        Me.New(app, picture.Name)
    End Sub

    Friend Sub New(app As Application, name As String)
        MyBase.New(app)
        Me.Name = name
    End Sub

    Public ReadOnly Property Nodes As ShapeNodes
        Get
            Return New ShapeNodes(App)
        End Get
    End Property
End Class

Public Class ShapeRange
    Inherits Part

    Friend Sub New(app As Application)
        MyBase.New(app)
    End Sub
End Class

Public Class ShapeNodes
    Inherits Part

    Friend Sub New(app As Application)
        MyBase.New(app)
    End Sub

    ' The outline of a picture or a callout's box: its four corners.
    Public ReadOnly Property Count As Integer
        Get
            Return 4
        End Get
    End Property

    Public ReadOnly Property Item(index As Integer) As ShapeNode
        Get
            Return New ShapeNode(App)
        End Get
    End Property
End Class

Public Class ShapeNode
    Inherits Part

    Friend Sub New(app As Application)
        MyBase.New(app)
    End Sub
End Class
