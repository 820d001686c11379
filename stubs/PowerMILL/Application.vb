' Stand-in for PowerMILL, the CAM program the library drives (a whole host program that can't run
' here). It holds one project (Project.vb) and answers the macro commands the library sends through
' DoCommand and DoCommandEx from what that project holds. Commands that only steer the screen are
' accepted plainly; an unknown command or entity raises, as PowerMILL reports an error. Numbers are
' printed and read with a point, whatever the culture.
<Runtime.InteropServices.ProgId("PowerMill.Application")>
Public Class Application
    Private Const Running As String = "RunningObject:PowerMill.Application"
    Private _form As List(Of Entity)
    Private _sketch As Pattern
    Private _open, _relative As Boolean
    Private _coordinates(2) As Double

    Public Property Visible As Boolean
    Public Property WindowState As Integer = 1
    Public Property GuiState As Boolean = True
    Public ReadOnly Property Project As New Project()

    ' Commands run to their end before DoCommand returns, so the stand-in is never busy when asked.
    Public ReadOnly Property Busy As Boolean

    ' Registers itself as the running instance that GetObject(, "PowerMill.Application") finds.
    Public Sub New()
        AppDomain.CurrentDomain.SetData(Running, Me)
    End Sub

    Public ReadOnly Property Version As Integer
        Get
            Return Project.Version
        End Get
    End Property

    Public Sub Quit()
        If AppDomain.CurrentDomain.GetData(Running) Is Me Then AppDomain.CurrentDomain.SetData(Running, Nothing)
    End Sub

    Public Sub DoCommand(ByVal command As String)
        Execute(command)
    End Sub

    Public Sub DoCommandEx(ByVal command As String, ByRef reply As Object)
        reply = Execute(command)
    End Sub

    Private Function Execute(ByVal command As String) As String
        ' Words are upper-cased and joined into the command's key; quoted texts are its arguments.
        Dim words As New List(Of String), args As New List(Of String)
        For Each token In PowerMill.Project.Split(command)
            If token.StartsWith("'") Then args.Add(token.Substring(1)) Else words.Add(token.ToUpperInvariant())
        Next
        Dim key = String.Join(" ", words)
        Select Case key
            Case "DIALOGS MESSAGE ON", "DIALOGS MESSAGE OFF", "DIALOGS ERROR ON", "DIALOGS ERROR OFF", "MACRO STOP", "PROJECT CLAIM",
                 "UNDRAW ALL", "MENUBARHELP DYNAMIC FORM", "ECHO ON DCPDEBUG UNTRACE COMMAND ACCEPT", "ECHO OFF DCPDEBUG UNTRACE COMMAND ACCEPT"
            Case "PROJECT OPEN"
                _Project = New Project(args(0))
            Case "PRINT VALUE PROJECTNAME"
                Return Project.Name & vbCrLf
            Case "PRINT VALUE PROJECTPATH"
                Return Project.Path & vbCrLf
            Case "FORM TOOLPATHSTATS"
                _form = New List(Of Entity) From {Project.Active("TOOLPATH")}
            Case "FORM NCPROGRAMSTATS"
                Dim program = Project.Active("NCPROGRAM")
                _form = If(program.Links.ContainsKey("Toolpaths"), program.Links("Toolpaths"), New List(Of Entity))
            Case "TOOLPATHSTATS CANCEL"
                _form = Nothing
            Case "EDIT NCPROGRAM PRINT"
                Return PrintNCProgram(Project.Find("NCPROGRAM", args(0)))
            Case "EDIT PATTERN INSTRUMENT ON", "EDIT PATTERN INSTRUMENT OFF"
                Project.Find("PATTERN", args(0))
            Case "EDIT PATTERN ; INSERT SKETCH"
                _sketch = Project.Active("PATTERN")
                _open = False
            Case "CREATE PATTERN ;", "CREATE WORKPLANE ;"
                ' The new entity is named with the first number that no entity of its kind has, and is active.
                Dim number = 1
                Do While Project.List(words(1)).Exists(Function(e) e.Name = CStr(number))
                    number += 1
                Loop
                Project.Active(words(1)) = Project.Add(words(1), CStr(number))
            Case "DELETE PATTERN"
                Dim pattern = Project.Find("PATTERN", args(0))
                Project.Patterns.Remove(pattern)
                If Project.Active.ContainsKey("PATTERN") AndAlso Project.Active("PATTERN") Is pattern Then Project.Active.Remove("PATTERN")
            Case "ABSOLUTE", "RELATIVE", "XYPLANE", "VIEWPLANE", "X", "Y", "Z", "ADD", "END", "CLOSE", "DELETE POINT", "DELETE SEGMENT", "QUIT SKETCHER ACCEPT"
                Sketch(key, args)
            Case Else
                If words.Count = 3 AndAlso key.StartsWith("PRINT ENTITY ") Then Return PrintEntity(words(2))
                If words.Count = 3 AndAlso key.StartsWith("PRINT FORMVALUE TOOLPATHSTATS.") Then Return FormValue(words(2).Substring(14))
                If words.Count = 2 AndAlso words(0) = "ACTIVATE" Then
                    Project.Active(words(1)) = Project.Find(words(1), args(0))
                ElseIf words.Count = 2 AndAlso words(0) = "RENAME" Then
                    Project.Find(words(1), args(0)).Name = args(1)
                ElseIf words.Count = 2 AndAlso words(0) = "SIZE" Then
                    Return Size(words(1), args)
                Else
                    Throw New ArgumentException("Unknown command: " & command)
                End If
        End Select
        Return ""
    End Function

    Private Shared Function Number(ByVal value As Double) As String
        Return value.ToString("0.######", CultureInfo.InvariantCulture)
    End Function

    ' A heading line, then one line per entity with its name in quotes; "*" marks the active one.
    Private Function PrintEntity(ByVal kind As String) As String
        Dim lines As New List(Of String) From {kind & " entities of project " & Project.Name}
        For Each item In Project.List(kind)
            Dim active = Project.Active.ContainsKey(kind) AndAlso Project.Active(kind) Is item
            lines.Add(If(active, "* '", "  '") & item.Name & "'")
        Next
        Return String.Join(vbCrLf, lines) & vbCrLf
    End Function

    ' Least x y z, then greatest x y z; the block gives each axis' least and greatest in turn, and
    ' SIZE MODEL with no name the box around all models.
    Private Function Size(ByVal kind As String, ByVal args As List(Of String)) As String
        Dim box As Double()
        If kind = "BLOCK" Then
            box = Project.Block.Box()
            Return "X: " & Number(box(0)) & " " & Number(box(3)) & vbCrLf & "Y: " & Number(box(1)) & " " & Number(box(4)) & vbCrLf &
                   "Z: " & Number(box(2)) & " " & Number(box(5)) & vbCrLf
        ElseIf kind = "MODEL" AndAlso args.Count = 0 Then
            box = Entity.Enclose(Project.Models.Select(Function(m) m.Box()).Where(Function(b) b IsNot Nothing).
                                 SelectMany(Function(b) {b.Take(3).ToArray(), b.Skip(3).ToArray()}))
        Else
            box = Project.Find(kind, args(0)).Box()
        End If
        If box Is Nothing Then Return "No size" & vbCrLf
        Return "Minimum: " & String.Join(" ", box.Take(3).Select(AddressOf Number)) & vbCrLf &
               "Maximum: " & String.Join(" ", box.Skip(3).Select(AddressOf Number)) & vbCrLf
    End Function

    ' Lines 2 and 3 hold the output and optional files after a label, the toolpaths follow from
    ' line 7 (name, a tab, the tool), and the status is the last line.
    Private Function PrintNCProgram(ByVal program As Entity) As String
        Dim lines As New List(Of String) From {"NCPROGRAM '" & program.Name & "'", "", "Output: " & program.Text("Output"),
                                              "Optional: " & program.Text("Optional"), "", "Toolpaths:", "----------"}
        If program.Links.ContainsKey("Toolpaths") Then
            For Each path As Toolpath In program.Links("Toolpaths")
                lines.Add("  " & path.Name & vbTab & If(path.Tool Is Nothing, "", path.Tool.Name))
            Next
        End If
        lines.Add("")
        lines.Add("Status: " & program.Text("Status"))
        Return String.Join(vbCrLf, lines) & vbCrLf
    End Function

    ' A field of the open statistics form, summed over its toolpaths: lengths in mm, times as
    ' h:mm:ss. Leads and links are the rapid, plunge, ramp and other moves, the cut is linear and
    ' arc moves, and the whole is both.
    Private Function FormValue(ByVal field As String) As String
        If field = "LIFTS" Then Return Number(Sum("LIFTS"))
        Dim unit = If(field.EndsWith("TIME"), "TIME", "LENGTH")
        Dim value = Stat(field.Substring(0, field.Length - unit.Length), unit)
        If unit = "LENGTH" Then Return Number(value)
        Return String.Format(CultureInfo.InvariantCulture, "{0}:{1:00}:{2:00.##}", Math.Floor(value / 3600), Math.Floor(value / 60) Mod 60, value Mod 60)
    End Function

    Private Function Stat(ByVal part As String, ByVal unit As String) As Double
        Select Case part
            Case "" : Return Stat("LDLNKTOTAL", unit) + Stat("TOTALCUT", unit)
            Case "LDLNKTOTAL" : Return Sum("RAPID" & unit) + Sum("PLUNGE" & unit) + Sum("RAMP" & unit) + Sum("OTHERS" & unit)
            Case "TOTALCUT" : Return Sum("LINCUT" & unit) + Sum("ARCCUT" & unit)
            Case "RAPID", "PLUNGE", "RAMP", "OTHERS", "LINCUT", "ARCCUT" : Return Sum(part & unit)
            Case Else : Throw New ArgumentException("Unknown statistic: " & part & unit)
        End Select
    End Function

    Private Function Sum(ByVal key As String) As Double
        Return _form.Sum(Function(path) path.Number(key))
    End Function

    ' The sketcher draws into the active pattern: X, Y and Z set the coordinates (in RELATIVE mode
    ' the step from the last point), ADD puts a point on the open stroke or starts one, END ends
    ' it, CLOSE ends it back at its first point. The stand-in's view looks down Z, so its view
    ' plane is the XY plane.
    Private Sub Sketch(ByVal key As String, ByVal args As List(Of String))
        Dim strokes = _sketch.Segments
        Select Case key
            Case "ABSOLUTE", "RELATIVE"
                _relative = key = "RELATIVE"
                _coordinates = If(_relative, New Double(2) {}, LastPoint())
            Case "X", "Y", "Z"
                _coordinates(Asc(key) - Asc("X")) = Double.Parse(args(0), CultureInfo.InvariantCulture)
            Case "ADD"
                Dim point = If(_relative, LastPoint().Select(Function(v, i) v + _coordinates(i)).ToArray(), CType(_coordinates.Clone(), Double()))
                If Not _open Then strokes.Add(New List(Of Double()))
                _open = True
                strokes.Last().Add(point)
                If _relative Then _coordinates = New Double(2) {}
            Case "END", "CLOSE"
                If _open AndAlso key = "CLOSE" Then strokes.Last().Add(strokes.Last()(0))
                _open = False
            Case "DELETE POINT", "DELETE SEGMENT"
                If key = "DELETE POINT" Then strokes.Last().RemoveAt(strokes.Last().Count - 1)
                If key = "DELETE SEGMENT" OrElse strokes.Last().Count = 0 Then strokes.RemoveAt(strokes.Count - 1) : _open = False
            Case "QUIT SKETCHER ACCEPT"
                _sketch = Nothing
        End Select
    End Sub

    Private Function LastPoint() As Double()
        If _sketch.Segments.Count = 0 Then Return New Double(2) {}
        Return CType(_sketch.Segments.Last().Last().Clone(), Double())
    End Function
End Class
