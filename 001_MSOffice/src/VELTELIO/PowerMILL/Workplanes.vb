' Wraps the workplane collection of a late-bound application object's project, and can create a
' new workplane through a text command. To find the one just made, CreateWorkplane snapshots the
' items before the command and diffs the items after it.
Imports System
Imports System.Collections

Namespace VELTELIO.PowerMILL
    Public Class Workplanes

        Dim _pmapp As Object
        Dim _workplanes As Object

        Friend Sub New(ByVal _application As Object)
            _pmapp = _application
            _workplanes = _application.Project.Workplanes
        End Sub

        Public Function CreateWorkplane() As Workplane
            ' The items are snapshotted before the command, because the command returns no handle
            ' to what it creates.
            Dim existing As New ArrayList()
            CreateWorkplane = Nothing
            For i As Integer = 0 To _workplanes.Count - 1
                existing.Add(_workplanes.Item(i))
            Next
            ' The collection is re-read after this call, so the loop below sees any workplane the
            ' command added.
            _pmapp.DoCommand("CREATE WORKPLANE ;")
            For i As Integer = 0 To _workplanes.Count - 1
                ' Any item absent from the snapshot counts as new. If several appear, the last one
                ' is returned, and Nothing comes back when none do.
                If existing.IndexOf(_workplanes.Item(i)) = -1 Then
                    CreateWorkplane = New Workplane(_pmapp, _workplanes.Item(i))
                End If
            Next
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Count = _workplanes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Workplane
            Get
                Item = New Workplane(_pmapp, _workplanes.Item(index))
            End Get
        End Property

        Public Function AskObject() As Object
            AskObject = _workplanes
        End Function

        Public Function AskParentObject() As Object
            AskParentObject = _pmapp
        End Function
    End Class
End Namespace
