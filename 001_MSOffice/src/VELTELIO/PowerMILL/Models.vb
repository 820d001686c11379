Imports System
Imports System.Text.RegularExpressions
Namespace VELTELIO.PowerMILL
    Public Class Models
        Dim _pmapp As Object
        Dim _Models As Object

        Friend Sub New(ByVal _application As Object)
            _pmapp = _application
            _Models = _application.Project.Models
        End Sub


        Public ReadOnly Property Count() As Integer
            Get
                Count = _Models.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Model
            Get
                Item = New Model(_pmapp, _Models.Item(index))
            End Get
        End Property

        ''' <summary>
        ''' Always returns six values. They stay zero when the reply has fewer than six numbers; a
        ''' failed step raises.
        ''' </summary>
        Public Function AskModelSize() As Double()
            Dim size(5) As Double
            AskModelSize = size
            Try
                Dim message As Object = Nothing
                _pmapp.DoCommandEx("SIZE MODEL", message)
                ' Matches signed integers and decimals, for example "-12", "3.5" and "-.25".
                Dim rx As New Regex("-?\d+\.?\d*|-?\.\d+")
                Dim matches As MatchCollection = rx.Matches(message)
                ' Only the first six numbers are used, in the order they appear in the reply. Val
                ' reads each match with a point as the decimal sign, whatever the culture.
                If matches.Count >= 6 Then
                    size(0) = Val(matches.Item(0).Value)
                    size(1) = Val(matches.Item(1).Value)
                    size(2) = Val(matches.Item(2).Value)
                    size(3) = Val(matches.Item(3).Value)
                    size(4) = Val(matches.Item(4).Value)
                    size(5) = Val(matches.Item(5).Value)
                Else
                    MsgBox("取模型尺寸错误")
                End If
            Catch e As Exception
                Throw
            End Try
        End Function

        Public Function AskObject() As Object
            AskObject = _Models
        End Function

        Public Function AskParentObject() As Object
            AskParentObject = _pmapp
        End Function

    End Class
End Namespace
