' Wraps the boundary collection of a late-bound application object's project, giving its count and
' its items as typed Boundary wrappers. The application and the collection are taken once at
' construction, and AskParentObject and AskObject hand them back unwrapped.
Imports System

Namespace VELTELIO.PowerMILL
    Public Class Boundaries

        Dim _pmapp As Object
        Dim _boundaries As Object

        Friend Sub New(ByVal _application As Object)
            _pmapp = _application
            _boundaries = _application.Project.Boundaries
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Count = _boundaries.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Boundary
            Get
                ' Each read builds a new wrapper, so two reads of one index give two distinct
                ' Boundary objects.
                Item = New Boundary(_pmapp, _boundaries.Item(index))
            End Get
        End Property


        Public Function AskObject() As Object
            AskObject = _boundaries
        End Function

        Public Function AskParentObject() As Object
            AskParentObject = _pmapp
        End Function


    End Class
End Namespace
