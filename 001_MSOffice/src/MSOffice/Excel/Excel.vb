Imports MSOffice.Shared
Namespace MSOffice.Excel

    ''' <summary>
    ''' Wraps the Microsoft Office Excel 14.0 Shapes.
    ''' </summary>
    Public Class Shapes
        Inherits ComObject

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can wrap an automation object.
        ''' The object is kept by the base class and reached through Tag.
        ''' </summary>
        Friend Sub New(ByVal shapes As Object)
            MyBase.New(shapes)
        End Sub

        ''' <summary>
        ''' Returns the parent Microsoft Excel application object.
        ''' </summary>
        ''' <remarks>The automation of Excel from other applications is not supported. In environments such as ASP other components may become unstable and fail if they automate Microsoft Office applications.
        ''' <para>There is currently no way to retrieve the sheet object that shapes belongs to.</para></remarks>
        Public ReadOnly Property Application As Application
            Get
                Dim res = Tag.Application ' must keep variable res for debugger
                ' A Nothing from Excel is returned as Nothing instead of a wrapper around Nothing,
                ' so callers can test the result directly.
                Return If(res Is Nothing, Nothing, New Application(res))
            End Get
        End Property

        ''' <summary>
        ''' Returns the number of shapes in the specified range.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                ' The late-bound result is converted to Integer on return.
                Return Tag.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the specified shape.
        ''' </summary>
        ''' <param name="index">The specific shape to select.</param>
        Default Public ReadOnly Property Range(ByVal index) As ShapeRange
            Get
                Dim res = Tag.Range(index)
                ' The index is untyped and reaches Excel unchanged, so a number, a name or an
                ' array of either is interpreted by Excel. A Nothing result yields Nothing rather
                ' than an empty wrapper.
                Return If(res Is Nothing, Nothing, New ShapeRange(res))
            End Get
        End Property

        ''' <summary>
        ''' Adds a callout placed at the specified point. 
        ''' </summary>
        ''' <param name="type">The callout type. See MsoCalloutType constants for which callout lines appear between the callout and the shape.</param>
        ''' <param name="left">The position of the left edge of the callout.</param>
        ''' <param name="top">The position of the top edge of the callout.</param>
        ''' <param name="width">The size of the callout.</param>
        ''' <param name="height">The size of the callout.</param>
        Public Function AddCallout(ByVal type As MsoCalloutType, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single) As Shape
            Dim res = Tag.AddCallout(type, left, top, width, height)
            Return If(res Is Nothing, Nothing, New Shape(res))
        End Function

        ''' <summary>
        ''' Creates a picture linked to a file. You can add pictures from Microsoft Help viewers, other Microsoft Help users, and so on by linking to the pictures and including them in the project or file to be distributed.
        ''' </summary>
        ''' <param name="filename">The picture to be inserted.</param>
        ''' <param name="linkToFile">Boolean that specifies whether the inserted picture is linked to the file it is created from. If this argument is set to True, when the document is reopened it checks the original file to determine whether it has been edited after the pictures were added. If the original file is more recent than the date saved in the document, the picture in the document is updated and the document displays the revised picture. If the original picture is not found, the picture from the last save is retained and a message displays indicating that the link has been lost. The default value is False.</param>
        ''' <param name="saveWithDocument">Boolean that specifies whether the linked picture is saved with the document. The default value is True.</param>
        ''' <param name="left">The position of the left edge of the shape. Can be a numeric value or one of the predefined constants for positioning.</param>
        ''' <param name="top">The position of the top edge of the shape. Can be a numeric value or one of the predefined constants for positioning. </param>
        ''' <param name="width">The size of the shape. If both width and height are set to –1, Microsoft Excel sizes the object to its native size. If the picture has no specified size, Excel makes it one inch high. Setting only one of these arguments to –1 causes Excel to scale this dimension to preserve the specified objects original proportions.</param>
        ''' <param name="height">The size of the shape. If both width and height are set to –1, Microsoft Excel sizes the object to its native size. If the picture has no specified size, Excel makes it one inch high. Setting only one of these arguments to –1 causes Excel to scale this dimension to preserve the specified objects original proportions.</param>
        Public Function AddPicture(ByVal filename As String, ByVal linkToFile As Boolean, ByVal saveWithDocument As Boolean, ByVal left As Double, ByVal top As Double, Optional ByVal width As Double = -1, Optional ByVal height As Double = -1) As Shape
            ' Excel expects tri-state flags here, where true is -1 and false is 0, so each Boolean
            ' is mapped explicitly rather than passed through. Width and height default to -1,
            ' which the documentation above describes as native sizing.
            Dim res = Tag.AddPicture(filename, (If(linkToFile, -1, 0)), (If(saveWithDocument, -1, 0)), left, top, width, height)
            Return If(res Is Nothing, Nothing, New Shape(res))
        End Function

        ''' <summary>
        ''' Creates a picture linked to a file. You can add pictures from Microsoft Help viewers, other Microsoft Help users, and so on by linking to the pictures and including them in the project or file to be distributed.
        ''' </summary>
        ''' <param name="filename">The picture to be inserted.</param>
        ''' <param name="linkToFile">Boolean that specifies whether the inserted picture is linked to the file it is created from. If this argument is set to True, when the document is reopened it checks the original file to determine whether it has been edited after the pictures were added. If the original file is more recent than the date saved in the document, the picture in the document is updated and the document displays the revised picture. If the original picture is not found, the picture from the last save is retained and a message displays indicating that the link has been lost. The default value is False.</param>
        ''' <param name="saveWithDocument">Boolean that specifies whether the linked picture is saved with the document. The default value is True.</param>
        ''' <param name="left">The position of the left edge of the shape. Can be a numeric value or one of the predefined constants for positioning.</param>
        ''' <param name="top">The position of the top edge of the shape. Can be a numeric value or one of the predefined constants for positioning. </param>
        ''' <param name="width">The size of the shape. If both width and height are set to –1, Microsoft Excel sizes the object to its native size. If the picture has no specified size, Excel makes it one inch high. Setting only one of these arguments to –1 causes Excel to scale this dimension to preserve the specified objects original proportions.</param>
        ''' <param name="height">The size of the shape. If both width and height are set to –1, Microsoft Excel sizes the object to its native size. If the picture has no specified size, Excel makes it one inch high. Setting only one of these arguments to –1 causes Excel to scale this dimension to preserve the specified objects original proportions.</param>
        Public Function AddPicture2(ByVal filename As String, ByVal linkToFile As Boolean, ByVal saveWithDocument As Boolean, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, Optional ByVal compress As MsoPictureCompress = MsoPictureCompress.msoPictureCompressDocDefault) As Shape
            ' Unlike AddPicture, width and height have no -1 default here, so callers must always
            ' give a size. Only the compression setting is optional.
            Dim res = Tag.AddPicture2(filename, (If(linkToFile, -1, 0)), (If(saveWithDocument, -1, 0)), left, top, width, height, compress)
            Return If(res Is Nothing, Nothing, New Shape(res))
        End Function

        ''' <summary>
        ''' Returns a specified shape.
        ''' </summary>
        ''' <param name="index">The shape to select. You can use the shape index (a number identifying the shape's relative order of creation) or the shape name (the name that appears in the Name box when you select the object). When counting shapes, you should consider all shapes on the sheet regardless of the shape sort order setting (Content or Position on Sheet) at the bottom of the Selection pane.</param>
        Public Function Item(ByVal index) As Shape
            ' The index is forwarded as is, either a creation-order number or a shape name. A
            ' lookup that fails raises from Excel rather than returning Nothing.
            Dim res = Tag.Item(index)
            Return If(res Is Nothing, Nothing, New Shape(res))
        End Function

    End Class

    Public Class Sheets
        Inherits ComObject

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can wrap an automation object.
        ''' The object is kept by the base class and reached through Tag.
        ''' </summary>
        Friend Sub New(ByVal sheets As Object)
            MyBase.New(sheets)
        End Sub

        ''' <summary>
        ''' The default property only delegates to Item, so sheets(x) and sheets.Item(x) always
        ''' behave identically. Change lookup logic in Item, not here.
        ''' </summary>
        Default Public ReadOnly Property _Default(ByVal index) As Worksheet
            Get
                Return Item(index)
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Dim res = Tag.Application ' must keep variable res for debugger
                Return If(res Is Nothing, Nothing, New Application(res))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Tag.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index) As Worksheet
            Get
                ' Whatever Excel returns is wrapped as a Worksheet. The index may be a position or
                ' a sheet name.
                Dim res = Tag.Item(index)
                Return If(res Is Nothing, Nothing, New Worksheet(res))
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return Tag.Visible
            End Get
            Set(ByVal value As Boolean)
                Tag.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Count and type are always forwarded. A caller that omits them gets one worksheet.
        ''' </summary>
        Public Function Add(Optional ByVal before As Worksheet = Nothing, Optional ByVal after As Worksheet = Nothing, Optional ByVal count As Integer = 1, Optional ByVal type As XlSheetType = XlSheetType.xlWorksheet) As Worksheet
            Dim res
            ' When both before and after are given, before wins and after is silently ignored. At
            ' most one position is ever sent to Excel.
            If before IsNot Nothing Then
                ' The empty argument slot is left missing in the late-bound call, so Excel applies
                ' its own default for it instead of receiving Nothing.
                res = Tag.Add(before.Tag, , count, type)
            ElseIf after IsNot Nothing Then
                res = Tag.Add(, after.Tag, count, type)
            Else
                ' With neither position given, both slots stay missing and Excel decides where the
                ' new sheets go.
                res = Tag.Add(, , count, type)
            End If
            Return If(res Is Nothing, Nothing, New Worksheet(res))
        End Function

        Public Sub Copy(Optional ByVal before As Worksheet = Nothing, Optional ByVal after As Worksheet = Nothing)
            If before IsNot Nothing Then
                ' Before and after are resolved as in Add: before wins, and after is only used
                ' when before is Nothing.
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

        Public Sub Move(Optional ByVal before As Worksheet = Nothing, Optional ByVal after As Worksheet = Nothing)
            If before IsNot Nothing Then
                ' Before and after are resolved as in Add: before wins, and after is only used
                ' when before is Nothing.
                Tag.Move(before.Tag)
            ElseIf after IsNot Nothing Then
                Tag.Move(, after.Tag)
            Else
                Tag.Move()
            End If
        End Sub

        Public Sub [Select](Optional ByVal replace = Nothing)
            ' A Nothing argument is omitted from the call rather than passed, so Excel falls back
            ' to its own default for replace.
            If replace Is Nothing Then
                Tag.Select()
            Else
                Tag.Select(replace)
            End If
        End Sub

    End Class
End Namespace
