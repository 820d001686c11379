' Wraps a late-bound Excel Characters object, a run of text inside a cell or shape, and forwards
' every member to Tag. Application and Font return Nothing when Excel does, and otherwise a new
' wrapper on each read. The string properties pass values straight through.
Namespace MSOffice.Excel
Public Class Characters
    Inherits ComObject
    Friend Sub New(characters As Object)
        MyBase.New(characters)
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Dim app As Object = Me.Tag.Application
            If app Is Nothing Then Return Nothing
            Return New Application(app)
        End Get
    End Property

    Public Property Caption As String
        Get
            Return Me.Tag.Caption
        End Get
        Set(value As String)
            Me.Tag.Caption = value
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Me.Tag.Count
        End Get
    End Property

    Public ReadOnly Property Font As Font
        Get
            Dim fontObj As Object = Me.Tag.Font
            If fontObj Is Nothing Then Return Nothing
            Return New Font(fontObj)
        End Get
    End Property

    Public Property PhoneticCharacters As String
        Get
            Return Me.Tag.PhoneticCharacters
        End Get
        Set(value As String)
            Me.Tag.PhoneticCharacters = value
        End Set
    End Property

    Public Property Text As String
        Get
            Return Me.Tag.Text
        End Get
        Set(value As String)
            Me.Tag.Text = value
        End Set
    End Property

    Public Function Delete() As Object
        Return Me.Tag.Delete()
    End Function

    ''' <summary>
    ''' The parameter name is bracketed because String is a Visual Basic keyword; the text goes to
    ''' Excel's Insert and its raw result is returned.
    ''' </summary>
    Public Function Insert([string] As String) As Object
        Return Me.Tag.Insert([string])
    End Function
End Class
End Namespace
