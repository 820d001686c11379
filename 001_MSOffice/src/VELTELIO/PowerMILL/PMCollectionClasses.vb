' Wraps PowerMILL automation objects so callers can work through typed classes. Each class keeps
' the application object next to the one item it was built with, and only code in this assembly
' can construct it. Boundary and StockModel only hand back their item. Model reads its name and ID
' from the item, and it renames or measures the model by sending command strings through the
' application object. Because everything is typed Object, each member call is resolved at run
' time.
Imports System.Text.RegularExpressions

Namespace VELTELIO.PowerMILL
Public Class Boundary
    Private _pmapp As Object
    Private _Boundary As Object

    Friend Sub New(ByVal _application As Object, ByVal Boundary_object As Object)
        Me._pmapp = _application
        Me._Boundary = Boundary_object
    End Sub

    ''' <summary>
    ''' The setter swaps the wrapped item with no checks, and later reads return the new value.
    ''' </summary>
    Property BoundaryObject As Object
        Get
            Return _Boundary
        End Get
        Set(value As Object)
            _Boundary = value
        End Set
    End Property

End Class

Public Class StockModel
    Private _pmapp As Object
    Private _StockModel As Object

    Friend Sub New(ByVal _application As Object, ByVal StockModel_object As Object)
        Me._pmapp = _application
        Me._StockModel = StockModel_object
    End Sub

    Property StockModelObject As Object
        Get
            Return _StockModel
        End Get
        Set(value As Object)
            _StockModel = value
        End Set
    End Property
End Class

Public Class Model

    Private _pmapp As Object
    Private _model As Object

    Friend Sub New(ByVal _application As Object, ByVal model_object As Object)
        Me._pmapp = _application
        Me._model = model_object
    End Sub

    Property Name() As String
        Get
            Return _model.Name
        End Get
        Set(ByVal Value As String)
            ' The old and new names go into the command inside single quotes, and the wrapped item
            ' itself is not replaced.
            _pmapp.DoCommand("RENAME Model '" & _model.Name & "' '" & Value & "'")
        End Set
    End Property

    ReadOnly Property ID() As String
        Get
            Return _model.ID
        End Get
    End Property

    Function AskSize() As Double()
        ' Six slots; they stay 0 when the command's output holds fewer than six numbers, and a
        ' failed command or conversion raises.
        Dim size(5) As Double
        Try
            Dim result As Object = Nothing
            ' Messages, errors and echo are switched off first so the query runs without prompts,
            ' and they are not switched back on afterwards.
            _pmapp.DoCommand("DIALOGS MESSAGE OFF")
            _pmapp.DoCommand("DIALOGS ERROR OFF")
            _pmapp.DoCommand("ECHO OFF DCPDEBUG UNTRACE COMMAND ACCEPT")
            _pmapp.DoCommandEx("SIZE MODEL '" & _model.Name & "'", result)
            ' If the output is "Min -1 -2 0 Max 5 6 3.5", the matches in order are -1, -2, 0, 5, 6
            ' and 3.5.
            Dim re As Regex = New Regex("-?\d+\.?\d*|-?\.\d+")
            Dim mc As MatchCollection = re.Matches(result) 'find all
            ' Only the first six matches are used, and any further numbers are ignored.
            If mc.Count >= 6 Then
                ' Val reads each match with a point as the decimal sign, whatever the culture.
                size(0) = Val(mc(0).Value)
                size(1) = Val(mc(1).Value)
                size(2) = Val(mc(2).Value)
                size(3) = Val(mc(3).Value)
                size(4) = Val(mc(4).Value)
                size(5) = Val(mc(5).Value)
            End If
        Catch ex As Exception
            ' The rethrow keeps the original stack trace.
            Throw
        End Try
        Return size
    End Function

    ''' <summary>
    ''' Returns the raw item so callers can make calls that are not wrapped here.
    ''' </summary>
    Function AskObject() As Object
        Return _model
    End Function

    Function AskParentObject() As Object
        Return _pmapp
    End Function

End Class


End Namespace
