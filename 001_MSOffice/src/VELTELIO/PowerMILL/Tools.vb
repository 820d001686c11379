' Wraps the tool collection of a late-bound application object's project, giving typed Tool
' wrappers by index or as an array, and finding positions by name or by wrapper. Every call reads
' the live collection from index 0, with no cached state beyond the two references set at
' construction.
Namespace VELTELIO.PowerMILL
    Public Class Tools
        Dim _pmapp As Object
        Dim _tools As Object

        Friend Sub New(ByVal _application As Object)
            _pmapp = _application
            _tools = _application.Project.Tools
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Count = _tools.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Tool
            Get
                Item = New Tool(_pmapp, _tools.Item(index))
            End Get
        End Property

        Public Function IndexOf(ByVal toolname As String) As Integer
            IndexOf = -1
            ' The scan does not stop at the first hit, so a duplicated name returns its last
            ' index, and -1 means no tool matched.
            For i As Integer = 0 To _tools.Count - 1
                If (_tools.Item(i).Name = toolname) Then
                    IndexOf = i
                End If
            Next
        End Function

        Public Function IndexOf(ByVal _tool As Tool) As Integer
            IndexOf = -1
            For i As Integer = 0 To _tools.Count - 1
                ' The comparison is by object reference against the wrapped item, so only a
                ' wrapper around this same underlying object matches.
                If (_tools.Item(i) Is _tool.AskObject) Then
                    IndexOf = i
                End If
            Next
        End Function


        Public Function ToArry() As Tool()
            ' When the collection is empty, the upper bound is -1, which makes a zero-length array
            ' rather than Nothing.
            Dim result(_tools.Count - 1) As Tool
            For i As Integer = 0 To _tools.Count - 1
                result(i) = New Tool(_pmapp, _tools.Item(i))
            Next
            Return result
        End Function

        Public Function AskObject() As Object
            AskObject = _tools
        End Function

        Public Function AskParentObject() As Object
            AskParentObject = _pmapp
        End Function

    End Class
End Namespace
