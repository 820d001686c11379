' Base class holding the late-bound COM reference that the Excel wrappers call through.
Namespace MSOffice.Excel
Public MustInherit Class ComObject
    Implements IDisposable
    Private _mTag As Object

    Friend Sub New(obj As Object)
        _mTag = obj
    End Sub

    Friend Sub SetTag(mTag As Object)
        _mTag = mTag
    End Sub

    Property Tag As Object
        Get
            Return _mTag
        End Get
        Friend Set(value As Object)
            _mTag = value
        End Set
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only drops the reference; after this, any wrapper member that reads Tag makes a
        ' late-bound call on Nothing and fails at run time.
        _mTag = Nothing
    End Sub
End Class
End Namespace
