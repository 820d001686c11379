' Stand-in for PowerMILL: the entities of its project (toolpaths, tools, boundaries, workplanes,
' stock models, models, patterns, feature sets, NC programs and the block), each with a name, an
' ID and the settings its project file gave it (the format is at the top of Project.vb).
Public Class Entity
    Friend Project As Project
    Friend Kind As String
    Friend ReadOnly Settings As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    Friend ReadOnly Links As New Dictionary(Of String, List(Of Entity))(StringComparer.OrdinalIgnoreCase)

    Public Property Name As String
    Public Property ID As String

    ' Settings that name entities (Tool, Boundary, Workplane, FeatureSet, Toolpaths) hold the
    ' entities themselves, so a rename keeps them; the others hold their values as written.
    Friend Overridable Sub Setting(ByVal key As String, ByVal values As List(Of String))
        Dim kind = key.ToUpperInvariant()
        If kind = "TOOLPATHS" Then kind = "TOOLPATH"
        If {"TOOL", "BOUNDARY", "WORKPLANE", "FEATURESET", "TOOLPATH"}.Contains(kind) Then
            Links(key) = values.Select(Function(v) Project.Find(kind, v)).ToList()
        Else
            Settings(key) = values
        End If
    End Sub

    Friend Function Link(ByVal key As String) As Entity
        Return If(Links.ContainsKey(key), Links(key).FirstOrDefault(), Nothing)
    End Function

    Friend Function Text(ByVal key As String) As String
        Return If(Settings.ContainsKey(key), Settings(key).FirstOrDefault(), Nothing) & ""
    End Function

    Friend Function Number(ByVal key As String) As Double
        Return If(Text(key) = "", 0, Double.Parse(Text(key), CultureInfo.InvariantCulture))
    End Function

    ' Least corner, then greatest corner; Nothing when the entity has no size.
    Friend Overridable Function Box() As Double()
        If Not Settings.ContainsKey("Box") Then Return Nothing
        Return Settings("Box").Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray()
    End Function

    ' The box around points given as x y z.
    Friend Shared Function Enclose(ByVal points As IEnumerable(Of Double())) As Double()
        If Not points.Any() Then Return Nothing
        Return {points.Min(Function(p) p(0)), points.Min(Function(p) p(1)), points.Min(Function(p) p(2)),
                points.Max(Function(p) p(0)), points.Max(Function(p) p(1)), points.Max(Function(p) p(2))}
    End Function
End Class

' A toolpath and the settings the library reads from it.
Public Class Toolpath
    Inherits Entity

    Public ReadOnly Property Strategy As Integer
        Get
            Return CInt(Number("Strategy"))
        End Get
    End Property

    Public ReadOnly Property Tolerance As Double
        Get
            Return Number("Tolerance")
        End Get
    End Property

    Public ReadOnly Property Thickness As Double
        Get
            Return Number("Thickness")
        End Get
    End Property

    Public ReadOnly Property UseAxialThickness As Boolean
        Get
            Return Number("UseAxialThickness") <> 0
        End Get
    End Property

    Public ReadOnly Property AxialThickness As Double
        Get
            Return Number("AxialThickness")
        End Get
    End Property

    Public ReadOnly Property Tool As Entity
        Get
            Return Link("Tool")
        End Get
    End Property

    Public ReadOnly Property Boundary As Entity
        Get
            Return Link("Boundary")
        End Get
    End Property

    Public ReadOnly Property Workplane As Entity
        Get
            Return Link("Workplane")
        End Get
    End Property

    Public ReadOnly Property FeatureSet As Entity
        Get
            Return Link("FeatureSet")
        End Get
    End Property

    Public ReadOnly Property Block As Entity
        Get
            Return Project.Block
        End Get
    End Property

    Public ReadOnly Property FeedRate As Parameter
        Get
            Return New Parameter(Number("FeedRate"))
        End Get
    End Property

    Public ReadOnly Property SpindleSpeed As Parameter
        Get
            Return New Parameter(Number("SpindleSpeed"))
        End Get
    End Property

    Public ReadOnly Property Units As Integer
        Get
            Return CInt(Number("Units"))
        End Get
    End Property

    Public ReadOnly Property Operation As Integer
        Get
            Return CInt(Number("Operation"))
        End Get
    End Property

    Public ReadOnly Property Batch As Boolean
        Get
            Return Number("Batch") <> 0
        End Get
    End Property

    Public ReadOnly Property Stepover As Double
        Get
            Return Number("Stepover")
        End Get
    End Property

    Public ReadOnly Property Stepdown As Double
        Get
            Return Number("Stepdown")
        End Get
    End Property
End Class

' A toolpath's feed rate or spindle speed.
Public Class Parameter
    Public ReadOnly Property Value As Double

    Friend Sub New(ByVal value As Double)
        Me.Value = value
    End Sub
End Class

' A pattern: strokes of points, drawn in the project file or in the sketcher.
Public Class Pattern
    Inherits Entity
    Friend ReadOnly Segments As New List(Of List(Of Double()))

    Friend Overrides Sub Setting(ByVal key As String, ByVal values As List(Of String))
        If Not key.Equals("Segment", StringComparison.OrdinalIgnoreCase) Then
            MyBase.Setting(key, values)
            Return
        End If
        Dim numbers = values.Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray()
        Segments.Add(Enumerable.Range(0, numbers.Length \ 3).Select(Function(i) numbers.Skip(3 * i).Take(3).ToArray()).ToList())
    End Sub

    Friend Overrides Function Box() As Double()
        Return Enclose(Segments.SelectMany(Function(s) s))
    End Function
End Class
