' Wraps the toolpath collection of a late-bound application object's project, giving typed
' Toolpath wrappers by index, by name or as a whole array. Lookups walk the underlying collection
' from index 0 on every call, with no cache. So they reflect whatever the collection holds at that
' moment, and each found item gets a new wrapper.
Imports System

Namespace VELTELIO.PowerMILL
    Public Class Toolpaths
        Dim _pmapp As Object
        Dim _toolpaths As Object
        Friend Sub New(ByVal _application As Object)
            _pmapp = _application
            _toolpaths = _application.Project.Toolpaths
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Count = _toolpaths.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Toolpath
            Get
                Item = New Toolpath(_pmapp, _toolpaths.Item(index))
            End Get
        End Property

        Public Function AskObject() As Object
            AskObject = _toolpaths
        End Function

        Public Function AskParentObject() As Object
            AskParentObject = _pmapp
        End Function

        Public Function GetToolpath(ByVal pathname As String) As Toolpath
            GetToolpath = Nothing
            ' The loop never stops early, so when several toolpaths share a name the last one
            ' wins. For example, with matches at 1 and 4, the item at 4 is returned, and Nothing
            ' comes back when none match.
            For i As Integer = 0 To _toolpaths.Count - 1
                If (_toolpaths.Item(i).Name = pathname) Then
                    GetToolpath = New Toolpath(_pmapp, _toolpaths.Item(i))
                End If
            Next
        End Function

        Public Function IndexOf(ByVal pathname As String) As Integer
            IndexOf = -1
            ' As with GetToolpath, the scan runs to the end, so duplicates give the highest
            ' matching index, and -1 means no match.
            For i As Integer = 0 To _toolpaths.Count - 1
                If (_toolpaths.Item(i).Name = pathname) Then
                    IndexOf = i
                End If
            Next
        End Function

        Public Function IndexOf(ByVal _path As Toolpath) As Integer
            IndexOf = -1
            For i As Integer = 0 To _toolpaths.Count - 1
                ' Matching is by reference identity with the object the wrapper holds, not by
                ' name. A wrapper around a different object yields -1 even if the names are equal.
                If (_toolpaths.Item(i) Is _path.AskObject) Then
                    IndexOf = i
                End If
            Next
        End Function

        ''' <summary>
        ''' On an empty collection the bound -1 yields a zero-length array, not Nothing.
        ''' </summary>
        Public Function ToArry() As Toolpath()
            Dim result(_toolpaths.Count - 1) As Toolpath
            For i As Integer = 0 To _toolpaths.Count - 1
                result(i) = New Toolpath(_pmapp, _toolpaths.Item(i))
            Next
            Return result
        End Function


    End Class
End Namespace
