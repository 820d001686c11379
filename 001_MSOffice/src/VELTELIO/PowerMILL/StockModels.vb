' Wraps the stock model collection of a late-bound application object's project, giving its count
' and its items as typed StockModel wrappers. The application and the collection are taken once at
' construction, and AskParentObject and AskObject hand them back unwrapped.
Imports System

Namespace VELTELIO.PowerMILL
    Public Class StockModels
        Dim _pmapp As Object
        Dim _stockmodels As Object

        Friend Sub New(ByVal _application As Object)
            _pmapp = _application
            _stockmodels = _application.Project.StockModels
        End Sub


        Public ReadOnly Property Count() As Integer
            Get
                Count = _stockmodels.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As StockModel
            Get
                ' Each read builds a new wrapper, so two reads of one index give two distinct
                ' StockModel objects.
                Item = New StockModel(_pmapp, _stockmodels.Item(index))
            End Get
        End Property

        Public Function AskObject() As Object
            AskObject = _stockmodels
        End Function

        Public Function AskParentObject() As Object
            AskParentObject = _pmapp
        End Function
    End Class
End Namespace
