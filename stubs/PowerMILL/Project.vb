' Stand-in for PowerMILL: the one project the stand-in holds, its entities, and the reader of its
' project file. PROJECT OPEN '<path>' reads a plain text file of this stand-in's own format, one
' item a line:
'
'   PROJECT 'Housing' Version 5100
'   BLOCK Box -10 -10 0 110 60 40
'   TOOL 'EM10' *
'   BOUNDARY 'B1' Box 0 0 0 100 50 30
'   TOOLPATH 'Rough1' * Box 0 0 5 100 50 30 Tool 'EM10' Strategy 25 Tolerance 0.1 FeedRate 1200
'     RapidLength 250 RapidTime 6 LinCutLength 1800 LinCutTime 95 Lifts 12
'   PATTERN 'P1' Segment 0 0 0 10 0 0 10 5 0
'   NCPROGRAM 'NC1' * Output 'C:/nc/NC1.tap' Toolpaths 'Rough1' 'Finish1' Status 'Written'
'
' A line starts with its kind (PROJECT, BLOCK, or an entity kind: TOOL, BOUNDARY, WORKPLANE,
' STOCKMODEL, MODEL, PATTERN, FEATURESET, TOOLPATH, NCPROGRAM) and the name in single quotes; a
' quoted text ends at a quote followed by a blank or the line's end, so a name may hold quotes. A
' "*" after the name makes the entity the active one of its kind. Then come settings, each a word
' followed by its values: numbers, written with a decimal point, or quoted texts. A line that starts
' with a blank goes on with the item above; a line that starts with # is a comment. Entities are
' listed in the order of the file and get the IDs 1, 2, 3 ... in that order.
'
' Settings: Version (PROJECT), the number the application reports. Box x y z x y z, least then
' greatest corner (BLOCK, BOUNDARY, MODEL, STOCKMODEL, FEATURESET, TOOLPATH). Segment x y z x y z
' ..., the points of one stroke (PATTERN; a pattern's box is that of its points). A toolpath's
' Tool, Boundary, Workplane, FeatureSet name entities given above it; Strategy, Operation and Units
' are the numbers of the choices; Tolerance, Thickness, UseAxialThickness (1 or 0),
' AxialThickness, FeedRate, SpindleSpeed, Batch (1 or 0), Stepover, Stepdown; its statistics are
' RapidLength, PlungeLength, RampLength, OthersLength, LinCutLength, ArcCutLength (mm), the same
' with Time in seconds, and Lifts. An NC program's Output and Optional files, Toolpaths (names
' given above it) and Status. A setting not given reads as 0, or as no entity.
Public Class Project
    Friend Name As String = ""
    Friend Path As String = ""
    Friend Version As Integer
    Friend Block As Entity
    Friend ReadOnly Active As New Dictionary(Of String, Entity)
    Friend ReadOnly NCPrograms As New List(Of Entity)
    Private _lastID As Integer

    Public ReadOnly Property Toolpaths As New List(Of Entity)
    Public ReadOnly Property Tools As New List(Of Entity)
    Public ReadOnly Property Boundaries As New List(Of Entity)
    Public ReadOnly Property Workplanes As New List(Of Entity)
    Public ReadOnly Property StockModels As New List(Of Entity)
    Public ReadOnly Property Models As New List(Of Entity)
    Public ReadOnly Property Patterns As New List(Of Entity)
    Public ReadOnly Property FeatureSets As New List(Of Entity)

    ' The project the application holds before one is opened: no name and no entities.
    Friend Sub New()
    End Sub

    Friend Sub New(ByVal file As String)
        Path = file
        Dim item As Entity = Nothing, header As Entity = Nothing
        Dim lines = IO.File.ReadAllLines(file)
        For n = 0 To lines.Length - 1
            Dim tokens = Split(lines(n))
            If tokens.Count = 0 OrElse tokens(0).StartsWith("#") Then Continue For
            Dim i = 0
            If Not Char.IsWhiteSpace(lines(n)(0)) Then
                i = If(tokens.Count > 1 AndAlso tokens(1).StartsWith("'"), 2, 1)
                item = Add(tokens(0).ToUpperInvariant(), If(i = 2, tokens(1).Substring(1), ""))
                If item.Kind = "PROJECT" Then header = item
                If i < tokens.Count AndAlso tokens(i) = "*" Then Active(item.Kind) = item : i += 1
            End If
            Do While i < tokens.Count
                Dim key = tokens(i), values As New List(Of String)
                i += 1
                Do While i < tokens.Count AndAlso (tokens(i).StartsWith("'") OrElse IsNumber(tokens(i)))
                    values.Add(If(tokens(i).StartsWith("'"), tokens(i).Substring(1), tokens(i)))
                    i += 1
                Loop
                item.Setting(key, values)
            Loop
        Next
        If header IsNot Nothing Then
            Name = header.Name
            Version = CInt(header.Number("Version"))
        End If
    End Sub

    ' The entities of one kind, in the order they were made; an unknown kind raises.
    Friend Function List(ByVal kind As String) As List(Of Entity)
        Select Case kind
            Case "TOOLPATH" : Return Toolpaths
            Case "TOOL" : Return Tools
            Case "BOUNDARY" : Return Boundaries
            Case "WORKPLANE" : Return Workplanes
            Case "STOCKMODEL" : Return StockModels
            Case "MODEL" : Return Models
            Case "PATTERN" : Return Patterns
            Case "FEATURESET" : Return FeatureSets
            Case "NCPROGRAM" : Return NCPrograms
            Case Else : Throw New ArgumentException("Unknown entity type: " & kind)
        End Select
    End Function

    Friend Function Find(ByVal kind As String, ByVal name As String) As Entity
        Dim found = List(kind).Find(Function(e) e.Name = name)
        If found Is Nothing Then Throw New ArgumentException(kind & " '" & name & "' does not exist")
        Return found
    End Function

    ' Makes an entity of the kind with the next ID and adds it to its list.
    Friend Function Add(ByVal kind As String, ByVal name As String) As Entity
        Dim item As Entity
        Select Case kind
            Case "TOOLPATH" : item = New Toolpath()
            Case "PATTERN" : item = New Pattern()
            Case Else : item = New Entity()
        End Select
        item.Project = Me
        item.Kind = kind
        item.Name = name
        Select Case kind
            Case "PROJECT" : Return item
            Case "BLOCK" : Block = item
            Case Else
                _lastID += 1
                item.ID = CStr(_lastID)
                List(kind).Add(item)
        End Select
        Return item
    End Function

    Friend Shared Function IsNumber(ByVal text As String) As Boolean
        Return Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, Nothing)
    End Function

    ' Splits a line into words and quoted texts; a quoted text keeps its opening quote and ends at
    ' a quote followed by a blank or the line's end.
    Friend Shared Function Split(ByVal line As String) As List(Of String)
        Dim tokens As New List(Of String)
        Dim i = 0
        Do While i < line.Length
            Dim j = i
            If Char.IsWhiteSpace(line(i)) Then
                i += 1
                Continue Do
            ElseIf line(i) = "'"c Then
                j = i + 1
                Do Until j >= line.Length OrElse (line(j) = "'"c AndAlso (j + 1 = line.Length OrElse Char.IsWhiteSpace(line(j + 1))))
                    j += 1
                Loop
                tokens.Add(line.Substring(i, j - i))
                j += 1
            Else
                Do Until j >= line.Length OrElse Char.IsWhiteSpace(line(j))
                    j += 1
                Loop
                tokens.Add(line.Substring(i, j - i))
            End If
            i = j
        Loop
        Return tokens
    End Function
End Class
