' Wraps the late-bound application objects for the project's pattern collection, its feature-set
' collection and a single toolpath, holding each underlying object next to the application object
' it came from. Property reads pass straight through to the wrapped object, and indexers and
' object-valued properties build a new wrapper on every access instead of caching one. Changes and
' queries such as renaming, creating a pattern, opening statistics and measuring a toolpath are
' sent as command strings through DoCommand or DoCommandEx. AskObject and AskParentObject hand
' back the raw objects for calls these wrappers do not cover.
Imports System.Text.RegularExpressions
Namespace VELTELIO.PowerMILL
Public Class Patterns
    ''' <summary>
    ''' Late-bound application object, so its members are resolved at run time; it is passed on to
    ''' every wrapper this class creates.
    ''' </summary>
    Dim _pmapp As Object
    Dim _Patterns As Object
    Friend Sub New(ByVal _application As Object)
        _pmapp = _application
        ' The collection reference is taken once here, and Count, Item, CreatePattern and ToArry
        ' all read this stored reference.
        _Patterns = _application.Project.Patterns
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return (_Patterns.Count)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As VELTELIO.PowerMILL.Pattern
        Get
            ' The index goes to the collection unchanged; the loops in this class walk it from 0
            ' to Count - 1, so they treat it as zero-based.
            Return New VELTELIO.PowerMILL.Pattern(_pmapp, _Patterns.Item(index))
        End Get
    End Property
    ''' <summary>
    ''' Finds the new pattern by taking a snapshot of the existing item references, running the
    ''' create command, then returning an item missing from the snapshot. ArrayList.IndexOf compares
    ''' with Equals. If nothing new turns up, Nothing is returned, and if several items are new, the
    ''' last one found wins.
    ''' </summary>
    Public Function CreatePattern() As VELTELIO.PowerMILL.Pattern
        Dim existing As New ArrayList()
        Dim pattern As VELTELIO.PowerMILL.Pattern = Nothing
        Dim count_a As Integer
        For count_a = 0 To _Patterns.Count - 1
            existing.Add(_Patterns.Item(count_a))
        Next
        ' The snapshot has to be taken before this command, or the new pattern would already be in
        ' it and could not be told apart.
        _pmapp.DoCommand("CREATE PATTERN ;")

        For count_b As Integer = 0 To _Patterns.Count - 1
            If existing.IndexOf(_Patterns.Item(count_b)) = -1 Then
                pattern = New VELTELIO.PowerMILL.Pattern(_pmapp, _Patterns.Item(count_b))
            End If
        Next
        Return pattern
    End Function
    Public Function ToArry() As VELTELIO.PowerMILL.Pattern()
        ' The upper bound is Count - 1, so a count of 3 gives result(2) with three slots, and a
        ' count of 0 gives result(-1), an empty array.
        Dim result(_Patterns.Count - 1) As VELTELIO.PowerMILL.Pattern
        For count_a As Integer = 0 To _Patterns.Count - 1
            result(count_a) = New VELTELIO.PowerMILL.Pattern(_pmapp, _Patterns.Item(count_a))
        Next
        Return result
    End Function
    Public Function AskObject() As Object
        Return _Patterns
    End Function
    Public Function AskParentObject() As Object
        Return _pmapp
    End Function
End Class
Public Class FeatureSets
    Dim _pmapp As Object
    Dim _FeatureSets As Object

    Friend Sub New(ByVal _application As Object)
        _pmapp = _application
        _FeatureSets = _application.Project.FeatureSets
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return _FeatureSets.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As VELTELIO.PowerMILL.FeatureSet
        Get
            ' A new FeatureSet wrapper is built on each read, as in Patterns.Item.
            Return New VELTELIO.PowerMILL.FeatureSet(_pmapp, _FeatureSets.Item(index))
        End Get
    End Property
    Public Function AskObject() As Object
        Return _FeatureSets
    End Function
    Public Function AskParentObject() As Object
        Return _pmapp
    End Function
End Class
Public Class Toolpath
    Dim _pmapp As Object
    Dim _Toolpath As Object

    ''' <summary>
    ''' Strategy converts the object's value into this enum by its number, so member order fixes the
    ''' mapping: unknown is 0, raster is 1, and so on.
    ''' </summary>
    Public Enum StrategyType
        unknown
        raster
        radial
        spiral
        pattern
        com_pattern
        com_boundary
        constantz
        offset_d
        pencil_corner
        stitch_corner
        automatic_corner
        along_corner
        multi_pencil_corner
        rotary
        point_projection
        line_projection
        plane_projection
        curve_projection
        profile
        opti_constz
        inter_constz
        swarf
        surface_proj
        embedded
        raster_area_clear
        offset_area_clear
        profile_area_clear
        drill
        wireframe_swarf
        raster_flat
        offset_flat
        plunge
        parametric_offset
        surface_machine
        port_area_clear
        port_plunge
        port_spiral
        method
        blisk
        blisk_hub
        blisk_blade
        disc_profile
        curve_profile
        curve_area_clear
        face
        chamfer
        wireframe_profile
    End Enum
    Public Enum OperationType
        general
        slotting
        profiling
        face_milling
        drill
        plunge_milling
        copy_milling
    End Enum
    Public Enum UnitsType
        metric
        imperial
    End Enum
    Friend Sub New(ByVal _application As Object, ByVal Toolpath_object As Object)
        _pmapp = _application
        _Toolpath = Toolpath_object
    End Sub
    Public Property ToolpathObject() As Object
        Get
            Return _Toolpath
        End Get
        Set(ByVal value As Object)
            ' Replacing the object sends every later read and command in this wrapper to the new
            ' toolpath.
            _Toolpath = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _Toolpath.Name
        End Get
        Set(ByVal value As String)
            ' The command names the toolpath by its current name in single quotes, and the new
            ' value is inserted as given.
            _pmapp.DoCommand("RENAME Toolpath '" & _Toolpath.Name & "' '" & value & "'")
        End Set
    End Property
    Public ReadOnly Property ID() As String
        Get
            Return _Toolpath.ID
        End Get
    End Property
    Public ReadOnly Property Strategy() As StrategyType
        Get
            Return _Toolpath.Strategy
        End Get
    End Property

    Public ReadOnly Property Tolerance() As Double
        Get
            Return _Toolpath.Tolerance
        End Get
    End Property
    Public ReadOnly Property Thickness() As Double
        Get
            Return _Toolpath.Thickness
        End Get
    End Property
    Public ReadOnly Property UseAxialThickness() As Boolean
        Get
            Return _Toolpath.UseAxialThickness
        End Get
    End Property
    Public ReadOnly Property AxialThickness() As Double
        Get
            Return _Toolpath.AxialThickness
        End Get
    End Property
    Public ReadOnly Property Tool() As VELTELIO.PowerMILL.Tool
        Get
            ' This property and the ones below it that return wrappers build a new wrapper around
            ' the toolpath's sub-object on every read.
            Return New VELTELIO.PowerMILL.Tool(_pmapp, _Toolpath.Tool)
        End Get
    End Property
    Public ReadOnly Property Boundary() As VELTELIO.PowerMILL.Boundary
        Get
            Return New VELTELIO.PowerMILL.Boundary(_pmapp, _Toolpath.Boundary)
        End Get
    End Property
    Public ReadOnly Property Workplane() As VELTELIO.PowerMILL.Workplane
        Get
            Return New VELTELIO.PowerMILL.Workplane(_pmapp, _Toolpath.Workplane)
        End Get
    End Property
    Public ReadOnly Property FeatureSet() As VELTELIO.PowerMILL.FeatureSet
        Get
            Return New VELTELIO.PowerMILL.FeatureSet(_pmapp, _Toolpath.FeatureSet)
        End Get
    End Property
    Public ReadOnly Property Block() As VELTELIO.PowerMILL.Block
        Get
            Return New VELTELIO.PowerMILL.Block(_pmapp, _Toolpath.Block)
        End Get
    End Property
    Public ReadOnly Property ToolpathFeedRate() As VELTELIO.PowerMILL.ToolpathFeedRate
        Get
            Return New VELTELIO.PowerMILL.ToolpathFeedRate(_pmapp, _Toolpath.FeedRate)
        End Get
    End Property
    Public ReadOnly Property SpindleSpeed As Double
        Get
            ' The speed is a sub-object, and its Value is read here.
            Return _Toolpath.SpindleSpeed.Value
        End Get
    End Property
    Public ReadOnly Property Units As UnitsType
        Get
            Return _Toolpath.Units
        End Get
    End Property
    Public ReadOnly Property Operation As OperationType
        Get
            Return _Toolpath.Operation
        End Get
    End Property
    Public ReadOnly Property Batch As Boolean
        Get
            Return _Toolpath.Batch
        End Get
    End Property
    Public ReadOnly Property Stepover As Double
        Get
            Return _Toolpath.Stepover
        End Get
    End Property
    Public ReadOnly Property Stepdown As Double
        Get
            Return _Toolpath.Stepdown
        End Get
    End Property
    Public ReadOnly Property ToolpathStats() As VELTELIO.PowerMILL.ToolpathStats
        Get
            ' ToolpathStats is given only the application, so the toolpath is activated and the
            ' statistics form is opened first, in this order, before the wrapper is built.
            _pmapp.DoCommand("ACTIVATE TOOLPATH '" & _Toolpath.Name & "'")
            _pmapp.DoCommand("UNDRAW ALL")
            _pmapp.DoCommand("FORM TOOLPATHSTATS")
            Return New VELTELIO.PowerMILL.ToolpathStats(_pmapp)
        End Get
    End Property
    Public Function AskPathSize() As Double()
        ' Six slots, indexes 0 to 5, which stay 0 if parsing fails.
        Dim pathSizes(5) As Double
        Dim reply As Object = Nothing
        ' The command output comes back through reply as text.
        _pmapp.DoCommandEx("SIZE TOOLPATH '" & _Toolpath.Name & "'", reply)
        ' Matches signed decimals written as 12, -10.5, 3. or -.75.
        Dim rx As Regex = New Regex("-?\d+\.?\d*|-?\.\d+")
        Dim matches As MatchCollection = rx.Matches(CStr(reply))
        ' The first six numbers are taken in order and any extra ones are ignored. For example, a
        ' reply of "X -10.5 20 Y 0 .5 Z -3 7" gives -10.5, 20, 0, 0.5, -3 and 7. Val reads '.' as
        ' the decimal point.
        If (matches.Count >= 6) Then
            pathSizes(0) = Val(matches(0).Value)
            pathSizes(1) = Val(matches(1).Value)
            pathSizes(2) = Val(matches(2).Value)
            pathSizes(3) = Val(matches(3).Value)
            pathSizes(4) = Val(matches(4).Value)
            pathSizes(5) = Val(matches(5).Value)
        Else
            ' With fewer than six numbers, a message naming the toolpath is shown and the all-zero
            ' array is still returned.
            MsgBox("取尺寸错误:" & _Toolpath.Name)
        End If
        Return pathSizes
    End Function
    Public Function AskObject() As Object
        ' Returns the wrapped toolpath object, the same value the ToolpathObject property gives.
        Return _Toolpath
    End Function
    Public Function AskParentObject() As Object
        Return _pmapp
    End Function

End Class
End Namespace
