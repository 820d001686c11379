' Wraps the Excel Worksheets collection and forwards each call to the underlying object in Tag
' through late binding. Members that return a sheet or the application wrap whatever the call
' returns in a new wrapper, or give Nothing when it returns Nothing, so each read yields a fresh
' wrapper. Add, Copy and Move share one placement rule: a non-null before wins, otherwise after is
' used, otherwise both placement arguments are left out. The print methods use the page range to
' decide whether To is sent at all.
Namespace MSOffice.Excel
Public Class Worksheets
    Inherits ComObject
    Friend Sub New(worksheets As Object)
        MyBase.New(worksheets)
    End Sub

    Public ReadOnly Property Application() As Application
        Get
            Dim obj = Tag.Application
            Return If(obj Is Nothing, Nothing, New Application(obj))
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return Tag.Count
        End Get
    End Property

    ''' <summary>
    ''' index is passed through unchanged, so its meaning is whatever the underlying Item accepts.
    ''' </summary>
    Public Default ReadOnly Property Item(index As Object) As Worksheet
        Get
            Dim obj = Tag.Item(index)
            Return If(obj Is Nothing, Nothing, New Worksheet(obj))
        End Get
    End Property

    Public Property Visible() As Boolean
        Get
            Return Tag.Visible
        End Get
        Set(value As Boolean)
            Tag.Visible = value
        End Set
    End Property


    Public Function Add(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing, Optional count As Integer = 1, Optional type As XlSheetType = XlSheetType.xlWorksheet) As Worksheet
        Dim obj As Object

        ' If both before and after are given, only before is used and after is ignored.
        If before IsNot Nothing Then
            obj = Tag.Add(before.Tag, , count, type)
        ElseIf after IsNot Nothing Then
            obj = Tag.Add(, after.Tag, count, type)
        Else
            ' With neither reference, the placement arguments are omitted so the underlying Add
            ' chooses the position, while count and type still apply.
            obj = Tag.Add(, , count, type)
        End If

        Return If(obj Is Nothing, Nothing, New Worksheet(obj))
    End Function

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

    Public Sub Move(Optional before As Worksheet = Nothing, Optional after As Worksheet = Nothing)
        If before IsNot Nothing Then
            Tag.Move(before.Tag)
        ElseIf after IsNot Nothing Then
            Tag.Move(, after.Tag)
        Else
            Tag.Move()
        End If
    End Sub

    Public Sub PrintOut(Optional from As Integer = 0, Optional [to] As Integer = -1, Optional copies As Integer = 1, Optional preview As Boolean = False, Optional activePrinter As String = "", Optional printToFile As Boolean = False, Optional collate As Boolean = False, Optional prToFileName As String = "")
        ' The default to of -1 is below the default from of 0, so To is omitted; for example, from
        ' 2 and to 5 sends both, but from 3 with the default to sends only From.
        If [to] < [from] Then
            Tag.PrintOut(from, , copies, preview, activePrinter, printToFile, collate, prToFileName)
        Else
            Tag.PrintOut(from, [to], copies, preview, activePrinter, printToFile, collate, prToFileName)
        End If
    End Sub

    Public Sub PrintOutEx(Optional from As Integer = 0, Optional [to] As Integer = -1, Optional copies As Integer = 1, Optional preview As Boolean = False, Optional activePrinter As String = "", Optional printToFile As Boolean = False, Optional collate As Boolean = False, Optional prToFileName As String = "", Optional ignorePrintAreas As Boolean = False)
        ' Same range rule as PrintOut, with ignorePrintAreas passed as an extra final argument.
        If [to] < [from] Then
            Tag.PrintOutEx(from, , copies, preview, activePrinter, printToFile, collate, prToFileName, ignorePrintAreas)
        Else
            Tag.PrintOutEx(from, [to], copies, preview, activePrinter, printToFile, collate, prToFileName, ignorePrintAreas)
        End If
    End Sub

    Public Sub PrintPreview(Optional enableChanges As Boolean = True)
        Tag.PrintPreview(enableChanges)
    End Sub

    Public Sub [Select](Optional replace As Object = Nothing)
        ' A null replace calls Select with no argument instead of passing Nothing, so the
        ' underlying default for that parameter applies.
        If replace Is Nothing Then
            Tag.Select()
        Else
            Tag.Select(replace)
        End If

    End Sub
End Class
End Namespace
