' Wraps the collection of open workbooks, turning each workbook object that Tag returns from Item,
' Add or Open into a new Workbook wrapper, or Nothing when none comes back. Add has three
' overloads, for no template, a template path string or an XlWBATemplate value, and the last two
' feed the same Tag.Add call.
Namespace MSOffice.Excel
    Public Class Workbooks
        Inherits ComObject

        Friend Sub New(workbooks As Object)
            MyBase.New(workbooks)
        End Sub

        ''' <summary>
        ''' Typed as Object so a caller can pass either a position or a workbook name through to
        ''' Tag.Item untouched.
        ''' </summary>
        Public Default ReadOnly Property Item(index As Object) As Workbook
            Get
                Dim o = Tag.Item(index)
                If (o Is Nothing) Then Return Nothing
                Return New Workbook(o)
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Dim o = Tag.Application
                If (o Is Nothing) Then Return Nothing
                Return New Application(o)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Tag.Count
            End Get
        End Property

        Public Function Add() As Workbook
            Dim o = Tag.Add()
            If (o Is Nothing) Then Return Nothing
            Return New Workbook(o)
        End Function

        Public Function Add(template As String) As Workbook
            Dim o = Tag.Add(template)
            If (o Is Nothing) Then Return Nothing
            Return New Workbook(o)
        End Function

        Public Function Add(template As XlWBATemplate) As Workbook
            Dim o = Tag.Add(template)
            If (o Is Nothing) Then Return Nothing
            Return New Workbook(o)
        End Function

        Public Sub Close()
            Tag.Close()
        End Sub

        ''' <summary>
        ''' All fifteen arguments are sent positionally in this order on every call, so the defaults
        ''' declared here, such as origin and updateLinks, are what Tag.Open receives rather than
        ''' being left out.
        ''' </summary>
        Public Function Open(filename As String, Optional updateLinks As Integer = 3, Optional [readOnly] As Boolean = False, Optional format As Integer = 2, Optional password As String = "", Optional writeResPassword As String = "", Optional ignoreReadOnlyRecommended As Boolean = False, Optional origin As XlPlatform = XlPlatform.xlMacintosh, Optional delimiter As String = "", Optional editable As Boolean = False, Optional notify As Boolean = False, Optional converter As Integer = 1, Optional addToMru As Boolean = False, Optional local As Boolean = False, Optional corruptLoad As XlCorruptLoad = XlCorruptLoad.xlNormalLoad) As Workbook
            Dim o = Tag.Open(filename, updateLinks, [readOnly], format, password, writeResPassword, ignoreReadOnlyRecommended, origin, delimiter, editable, notify, converter, addToMru, local, corruptLoad)
            If (o Is Nothing) Then Return Nothing
            Return New Workbook(o)
        End Function

        ''' <summary>
        ''' A call with just a file name binds here, since Visual Basic prefers an overload that
        ''' needs no omitted optional arguments, and only the name is forwarded.
        ''' </summary>
        Public Function Open(filename As String) As Workbook
            Dim o = Tag.Open(filename)
            If (o Is Nothing) Then Return Nothing
            Return New Workbook(o)
        End Function
    End Class
End Namespace
