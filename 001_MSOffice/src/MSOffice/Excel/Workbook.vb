' Wraps a workbook, forwarding most properties and methods straight to Tag and wrapping object
' results such as ActiveSheet, Worksheets and Application in new instances on each read. Renaming
' goes through saving: the FullName and Name setters both call SaveAs, so assigning either one
' writes the file to disk. SaveAs and SaveCopyAs choose between a call with no argument and a call
' with the file name, depending on whether a usable name was given.
Namespace MSOffice.Excel
    Public Class Workbook
        Inherits ComObject

        Friend Sub New(workbook As Object)
            MyBase.New(workbook)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Dim o = Tag.Application
                If (o Is Nothing) Then Return Nothing
                Return New Application(o)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Dim o = Tag.ActiveSheet
                If (o Is Nothing) Then Return Nothing
                Return New Worksheet(o)
            End Get
        End Property

        Public Property Author As String
            Get
                Return Tag.Author
            End Get
            Set(value As String)
                Tag.Author = value
            End Set
        End Property

        ''' <summary>
        ''' Excel's name is read-only: setting FullName or Name saves the workbook under the new name.
        ''' </summary>
        Public Property FullName As String
            Get
                Return Tag.FullName
            End Get
            Set(value As String)
                ' A blank or whitespace-only value still reaches SaveAs, which then calls
                ' Tag.SaveAs with no argument instead of passing the name.
                SaveAs(value)
            End Set
        End Property

        Public Property Name As String
            Get
                Return Tag.Name
            End Get
            Set(value As String)
                ' The new name is joined to the current folder read from Path, so the file stays
                ' in the same directory; for example, Path "C:\Data" and value "Q1.xlsx" give
                ' "C:\Data\Q1.xlsx". A value that is itself a rooted path replaces the folder
                ' entirely, because Path.Combine keeps only the later rooted part.
                SaveAs(System.IO.Path.Combine(Path, value))
            End Set
        End Property

        Public Property Password As String
            Get
                Return Tag.Password
            End Get
            Set(value As String)
                Tag.Password = value
            End Set
        End Property

        Public ReadOnly Property Path As String
            Get
                Return Tag.Path
            End Get
        End Property

        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return Tag.[ReadOnly]
            End Get
        End Property

        Public Property Saved As Boolean
            Get
                Return Tag.Saved
            End Get
            Set(value As Boolean)
                Tag.Saved = value
            End Set
        End Property

        Public Property WritePassword As String
            Get
                Return Tag.WritePassword
            End Get
            Set(value As String)
                Tag.WritePassword = value
            End Set
        End Property

        Public ReadOnly Property Worksheets As Worksheets
            Get
                Dim o = Tag.Worksheets
                If (o Is Nothing) Then Return Nothing
                Return New Worksheets(o)
            End Get
        End Property

        Public Sub Activate()
            Tag.Activate()
        End Sub

        Public Sub AddToFavorites()
            Tag.AddToFavorites()
        End Sub

        Public Sub ApplyTheme(filename As String)
            Tag.ApplyTheme(filename)
        End Sub

        Public Function CanCheckIn() As Boolean
            Return Tag.CanCheckIn()
        End Function

        Public Sub MergeWorkbook(filename As String)
            Tag.MergeWorkbook(filename)
        End Sub

        ''' <summary>
        ''' The password argument is always forwarded, even when the caller omits it.
        ''' </summary>
        Public Sub Protect(Optional pWord As String = "")
            Tag.Protect(pWord)
        End Sub

        Public Sub RefreshAll()
            Tag.RefreshAll()
        End Sub

        Public Sub Save()
            Tag.Save()
        End Sub

        Public Sub SaveAs(Optional filename As String = Nothing)
            ' IsNullOrWhiteSpace treats Nothing, an empty string and spaces alike, so the omitted
            ' default and any blank name all take the no-argument branch.
            If (String.IsNullOrWhiteSpace(filename)) Then
                Tag.SaveAs()
            Else
                Tag.SaveAs(filename)
            End If
        End Sub

        Public Sub SaveCopyAs(Optional filename As String = Nothing)
            ' Same blank-name rule as SaveAs, applied to the copy call.
            If (String.IsNullOrWhiteSpace(filename)) Then
                Tag.SaveCopyAs()
            Else
                Tag.SaveCopyAs(filename)
            End If
        End Sub

        Public Sub Unprotect(Optional pWord As String = "")
            Tag.Unprotect(pWord)
        End Sub

        Public Sub UnprotectSharing(Optional sharingPassword As String = "")
            Tag.UnprotectSharing(sharingPassword)
        End Sub

        Public Sub UpdateFromFile()
            Tag.UpdateFromFile()
        End Sub
    End Class
End Namespace
