' The PowerMILL wrappers, run against the stand-in in stubs/PowerMILL, which reads
' the project files written here (their format is at the top of stubs/PowerMILL/Project.vb).
Public Class PowerMillTests
    Implements IDisposable

    ''' <summary>
    ''' Project text in the line format the Project reader parses. A star after a name marks the
    ''' active entity (BN6, B2, W2, Finish1, NC1), a Box gives the least corner then the greatest
    ''' corner, and indented lines continue the toolpath above them.
    ''' </summary>
    Private Const Housing As String =
        "PROJECT 'Housing' Version 5100
BLOCK Box -10 -5 0 110 65 40
TOOL 'EM10'
TOOL 'BN6' *
BOUNDARY 'B1' Box 0 0 0 100 50 30
BOUNDARY 'B2' * Box 10 10 0 20 20 5
WORKPLANE 'W1'
WORKPLANE 'W2' *
FEATURESET 'Holes' Box 5 5 -20 95 45 0
FEATURESET 'Slots'
STOCKMODEL 'S1'
STOCKMODEL 'S2'
MODEL 'Body' Box 0 0 0 100 50 30
MODEL 'Boss' Box 40 20 30 60 80 45
PATTERN 'P1' Segment 0 0 0 10 0 0 10 5 2
PATTERN 'Empty'
TOOLPATH 'Rough1' Box 0 0 5 100 50 30 Tool 'EM10' Boundary 'B1' Workplane 'W2' FeatureSet 'Holes'
  Strategy 25 Operation 1 Tolerance 0.1 Thickness 0.5 UseAxialThickness 1 AxialThickness 0.2
  FeedRate 1200 SpindleSpeed 8000 Batch 1 Stepover 4 Stepdown 1.5
  RapidLength 250 PlungeLength 20 RampLength 30 OthersLength 5 LinCutLength 1800 ArcCutLength 200
  RapidTime 6 PlungeTime 12 RampTime 18 OthersTime 4 LinCutTime 5430 ArcCutTime 600 Lifts 12
TOOLPATH 'Finish1' * Box 2 2 0 98 48 30 Tool 'BN6' Strategy 1 Units 1
  RapidLength 100 LinCutLength 900 RapidTime 30 LinCutTime 1800 Lifts 3
NCPROGRAM 'NC1' * Output 'C:/nc/NC1.tap' Toolpaths 'Rough1' 'Finish1' Status 'Written'
NCPROGRAM 'NC2' Output 'D:/out/NC2.tap' Optional 'D:/out/NC2.opt' Toolpaths 'Finish1' Status 'Not written'
"

    ''' <summary>
    ''' xUnit builds a new class instance for each test and calls Dispose after it, so each test
    ''' gets its own Application.
    ''' </summary>
    Private ReadOnly pm As New Application()
    ''' <summary>
    ''' Path of the project file last written by Open; Dispose deletes it.
    ''' </summary>
    Private file As String

    ' Writes the project file, starts a stand-in PowerMILL and opens the project in it.
    Private Function Open(Optional ByVal text As String = Housing) As Project
        ' Each call makes a fresh temp name, so files from different tests never collide.
        file = IO.Path.Combine(IO.Path.GetTempPath(), "pm-" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(file, text)
        ' ConnectToNew must succeed before any command is sent, because DoCommand and Project both
        ' go to this instance.
        Assert.True(pm.ConnectToNew())
        pm.DoCommand("PROJECT OPEN '" & file & "'")
        Return pm.Project
    End Function

    ''' <summary>
    ''' Quits only while the application still answers AskObject, since
    ''' ConnectsAndDrivesTheApplication quits it itself.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If pm.AskObject() IsNot Nothing Then pm.Quit()
        If file IsNot Nothing Then IO.File.Delete(file)
    End Sub

    ''' <summary>
    ''' Turns GetEntitySize's six ByRef outputs into one array in x0, x1, y0, y1, z0, z1 order, and
    ''' fails the test if the call returns False.
    ''' </summary>
    Private Shared Function Size(ByVal project As Project, ByVal type As EntityType, ByVal name As String) As Double()
        Dim x0, x1, y0, y1, z0, z1 As Double
        Assert.True(project.GetEntitySize(type, name, x0, x1, y0, y1, z0, z1))
        Return {x0, x1, y0, y1, z0, z1}
    End Function

    <Fact>
    Public Sub ConnectsAndDrivesTheApplication()
        Open()
        Assert.Equal(5100, pm.Version)
        ' The printed value comes back with a trailing CRLF.
        Assert.Equal("Housing" & vbCrLf, pm.DoCommandEx("PRINT VALUE PROJECTNAME"))

        ' A second Application attaches to the running instance and sees the same open project;
        ' once pm quits there is nothing to attach to, so Connect throws.
        Dim attached As New Application()
        Assert.True(attached.Connect())
        Assert.Equal("Housing", attached.Project.Name)
        pm.Quit()
        Assert.ThrowsAny(Of Exception)(Function() attached.Connect())
    End Sub

    <Fact>
    Public Sub ReadsProjectNamePathAndEntityLists()
        Dim project = Open()
        Assert.Equal("Housing", project.Name)
        ' Fullpath reports the path with its forward slashes turned into backslashes.
        Assert.Equal(file.Replace("/", "\"), project.Fullpath)
        Dim count As Integer, names As String() = Nothing, active As Integer
        ' count, names and active are ByRef outputs; active is the 0-based index of the starred
        ' entry, here Finish1.
        project.GetEntityList(EntityType.pmToolpath, count, names, active)
        Assert.Equal(New String() {"Rough1", "Finish1"}, names)
        Assert.Equal(2, count)
        Assert.Equal(1, active)
        Assert.Equal("BN6", project.GetActiveEntityName(EntityType.pmTool))
        ' No stock model is starred, so the active name is an empty string rather than an error.
        Assert.Equal("", project.GetActiveEntityName(EntityType.pmStockModel))
        ' At version 5100 the last created model is the last MODEL line, Boss.
        Assert.Equal("Boss", project.GetLastCreatedEntityName(EntityType.pmModel))
        Assert.Equal("NCPROGRAM", project.GetEntityIDName(EntityType.pmNCProgram))
    End Sub

    <Fact>
    Public Sub MeasuresEntities()
        Dim project = Open()
        ' B2's box 10 10 0 20 20 5 comes back per axis: least and greatest x, then y, then z.
        Assert.Equal(New Double() {10, 20, 10, 20, 0, 5}, Size(project, EntityType.pmBoundary, "B2"))
        ' P1's points (0,0,0), (10,0,0) and (10,5,2) span 0 to 10 in x, 0 to 5 in y and 0 to 2 in
        ' z.
        Assert.Equal(New Double() {0, 10, 0, 5, 0, 2}, Size(project, EntityType.pmPattern, "P1"))
        Assert.Equal(New Double() {5, 95, 5, 45, -20, 0}, Size(project, EntityType.pmFeatureSet, "Holes"))
        Assert.Equal(New Double() {2, 98, 2, 48, 0, 30}, Size(project, EntityType.pmToolpath, "Finish1"))
        ' An empty model name measures all models together: Body and Boss unite to x 0..100, y
        ' 0..80, z 0..45.
        Assert.Equal(New Double() {0, 100, 0, 80, 0, 45}, Size(project, EntityType.pmModel, ""))
        ' AskPathSize, unlike GetEntitySize, gives the least corner then the greatest corner, in
        ' the order Rough1's box is written.
        Assert.Equal(New Double() {0, 0, 5, 100, 50, 30}, project.Toolpaths(0).AskPathSize())
        Assert.Equal(New Double() {40, 20, 30, 60, 80, 45}, project.Models(1).AskSize())
        ' AskModelSize gives the union of both models as least corner then greatest corner.
        Assert.Equal(New Double() {0, 0, 0, 100, 80, 45}, project.Models.AskModelSize())
    End Sub

    <Fact>
    Public Sub BrowsesEntitiesToolpathSettingsAndRenames()
        Dim project = Open()
        Dim paths = project.Toolpaths
        Dim rough = paths(0)
        Assert.Equal(2, paths.Count)
        Assert.Equal(Toolpath.StrategyType.raster_area_clear, rough.Strategy)
        Assert.Equal(Toolpath.OperationType.slotting, rough.Operation)
        Assert.Equal(Toolpath.UnitsType.imperial, paths(1).Units)
        Assert.Equal({0.1, 0.5, 0.2, 8000, 4, 1.5}, {rough.Tolerance, rough.Thickness, rough.AxialThickness, rough.SpindleSpeed, rough.Stepover, rough.Stepdown})
        Assert.True(rough.UseAxialThickness AndAlso rough.Batch)
        Assert.Equal(1200.0, rough.ToolpathFeedRate.AskObject().Value)
        ' Each reference resolves to the entity named on Rough1's line; the boundary is reached
        ' through BoundaryObject, the others through AskObject.
        Assert.Equal({"EM10", "B1", "W2", "Holes"}, {rough.Tool.AskObject().Name, rough.Boundary.BoundaryObject.Name, rough.Workplane.AskObject().Name, rough.FeatureSet.AskObject().Name})
        Assert.NotNull(rough.Block.AskObject())
        Assert.Equal("Finish1", paths.GetToolpath("Finish1").Name)
        ' IndexOf takes either a name or an entry and gives its 0-based position.
        Assert.Equal(1, paths.IndexOf("Finish1"))
        Assert.Equal(1, paths.IndexOf(paths(1)))
        Assert.Equal(2, paths.ToArry().Length)

        Dim tools = project.Tools
        Assert.Equal(1, tools.IndexOf("BN6"))
        Assert.Equal(1, tools.IndexOf(tools(1)))
        Assert.Equal("EM10", tools.ToArry()(0).AskObject().Name)
        ' Each of these six collections reads two entries from Housing.
        Assert.Equal({2, 2, 2, 2, 2, 2}, {tools.Count, project.Boundaries.Count, project.Workplanes.Count, project.StockModels.Count, project.Models.Count, project.FeatureSets.Count})
        Assert.Equal({"B2", "W1", "S2", "Boss", "Slots"}, {project.Boundaries(1).BoundaryObject.Name, project.Workplanes(0).AskObject().Name,
                     project.StockModels(1).StockModelObject.Name, project.Models(1).Name, project.FeatureSets(1).AskObject().Name})
        Assert.Equal({"P1", "Empty"}, project.Patterns.ToArry().Select(Function(p) p.Name))
        Assert.NotEqual(project.Models(0).ID, project.Models(1).ID)

        rough.Name = "Rough2"
        project.Models(0).Name = "Base"
        Assert.Equal("Rough2", rough.Name)
        Assert.Equal("Base", project.Models(0).Name)
        ' The collection fetched before the rename already finds the new name at position 0.
        Assert.Equal(0, paths.IndexOf("Rough2"))
    End Sub

    <Fact>
    Public Sub ReadsAndSteersNCPrograms()
        Dim project = Open()
        Dim programs = project.NCprograms
        Assert.Equal(2, programs.Count)
        ' ActiveItem gives the name of the starred program.
        Assert.Equal("NC1", programs.ActiveItem)
        Dim nc2 = programs(1)
        ' OutputFile turns slashes into backslashes, while OptionalFile keeps them as written.
        Assert.Equal("D:\out\NC2.tap", nc2.OutputFile)
        Assert.Equal("D:/out/NC2.opt", nc2.OptionalFile)
        Assert.Equal("Not written", nc2.Stats)
        Assert.Equal({"Rough1", "Finish1"}, programs(0).AskToolpaths().Select(Function(t) t.Name))

        ' Setting ActiveIndex activates the program in the application, as the fresh name query
        ' shows.
        programs.ActiveIndex = 1
        Assert.Equal("NC2", project.GetActiveEntityName(EntityType.pmNCProgram))
        nc2.Name = "NC2b"
        ' A fresh NCprograms read finds the renamed program both by its new name and by the
        ' object.
        Assert.Equal(1, project.NCprograms.IndexOf("NC2b"))
        Assert.Equal(1, project.NCprograms.IndexOf(nc2))
        programs.ActiveItem = "NC1"
        Assert.Equal(0, programs.ActiveIndex)
        Assert.Equal("NC1", project.NCprograms.ToArry()(project.NCprograms.ActiveIndex).Name)

        ' A project with no NC programs.
        IO.File.WriteAllText(file, "PROJECT 'Bare' Version 5100" & vbLf)
        ' Reopening in the same application replaces the project behind the existing project
        ' object, so the next NCprograms read sees the bare file.
        pm.DoCommand("PROJECT OPEN '" & file & "'")
        Dim none = project.NCprograms
        ' With no NCPROGRAM lines the collection is empty and IndexOf gives -1 rather than
        ' throwing.
        Assert.Equal(0, none.Count)
        Assert.Empty(none.ToArry())
        Assert.Equal(-1, none.IndexOf("NC1"))
    End Sub

    <Fact>
    Public Sub ReadsToolpathAndNCProgramStatistics()
        Dim project = Open()
        Dim rough = project.Toolpaths(0).ToolpathStats
        ' The lead and link length, 305, is rapid 250 + plunge 20 + ramp 30 + others 5. The cut
        ' length, 2000, is 1800 + 200, and the total, 2305, is the sum of the two.
        Assert.Equal({250.0, 20, 30, 5, 305, 1800, 200, 2000, 2305, 12}, {rough.RapidLength, rough.PlungeLength, rough.RampLength, rough.OthersLength,
                     rough.LdLnkTotalLength, rough.LinCutLength, rough.ArcCutLength, rough.TotalCutLength, rough.Length, rough.Lifts})
        ' Times come as h:m:s and are read as minutes: 5430 s print as 1:30:30, which reads as 90.5.
        Assert.Equal(90.5, rough.LinCutTime, 6)
        ' A rapid time of 6 s reads as 0.1 minute.
        Assert.Equal(0.1, rough.RapidTime, 6)
        ' The lead and link time is 6 + 12 + 18 + 4 = 40 s.
        Assert.Equal(40 / 60, rough.LdLnkTotalTime, 6)
        ' The cut time is 5430 + 600 = 6030 s, and the total time adds the 40 s to give 6070 s.
        Assert.Equal(6030 / 60, rough.TotalCutTime, 6)
        Assert.Equal(6070 / 60, rough.Time, 6)
        ' Plunge 12 s, ramp 18 s and arc 600 s give 0.2, 0.3 and 10 minutes; every value is
        ' rounded to 6 places before comparing.
        Assert.Equal({0.2, 0.3, Math.Round(4 / 60, 6), 10}, {rough.PlungeTime, rough.RampTime, rough.OthersTime, rough.ArcCutTime}.Select(Function(v) Math.Round(v, 6)))

        Dim nc1 = project.NCprograms(0).ToolpathStats
        ' NC1 sums its two toolpaths: rapid 250 + 100 = 350, length 2305 + 1000 = 3305, lifts 12 +
        ' 3 = 15.
        Assert.Equal({350.0, 3305, 15}, {nc1.RapidLength, nc1.Length, nc1.Lifts})
        ' Rough1's 6070 s plus Finish1's 30 + 1800 s makes 7900 s.
        Assert.Equal(7900 / 60, nc1.Time, 6)
    End Sub

    <Fact>
    Public Sub CreatesAndSketchesPatternsAndWorkplanes()
        Dim project = Open()
        Dim patterns = project.Patterns
        ' New patterns get numeric names, "1" and then "2" here.
        Dim slot = patterns.CreatePattern()
        Dim spare = patterns.CreatePattern()
        Assert.Equal({"1", "2"}, {slot.Name, spare.Name})
        Assert.Equal("2", project.GetLastCreatedEntityName(EntityType.pmPattern))
        slot.Activate()
        slot.InsertSketch()
        slot.AddPoint(1, 2)
        slot.AddPoint(New Double() {4, 6, 1})
        slot.IsAbsolute(False)
        ' In relative mode this point lies 2 along x from (4,6,1), giving (6,6,1), which sets the
        ' greatest x.
        slot.AddPoint(2, 0, 0)
        slot.CloseSegment()
        slot.IsAbsolute(True)
        slot.IsXyplane(False)
        slot.AddPoint(-3, 1, 0)
        slot.AddPoint(-3, 9, 0)
        ' DeletePoint drops (-3,9,0); otherwise the greatest y would be 9 rather than 6.
        slot.DeletePoint()
        slot.EndSegment()
        slot.QuitSketch()
        ' The points (1,2), (4,6,1), (6,6,1) and (-3,1,0) give x -3..6, y 1..6 and z 0..1.
        Assert.Equal(New Double() {-3, 6, 1, 6, 0, 1}, Size(project, EntityType.pmPattern, "1"))

        slot.Name = "Slot"
        slot.SetInstrument(True)
        ' Deleting "2" leaves P1, Empty and Slot, and the collection fetched earlier reports the
        ' new count.
        spare.DeletePattern()
        Assert.Equal(3, patterns.Count)
        Assert.Equal("Slot", project.GetActiveEntityName(EntityType.pmPattern))
        ' With "1" renamed to Slot, the next new pattern takes "1" again.
        Assert.Equal("1", patterns.CreatePattern().Name)

        Dim workplane = project.Workplanes.CreateWorkplane()
        Assert.Equal("1", workplane.AskObject().Name)
        Assert.Equal(3, project.Workplanes.Count)

        ' Under a culture that writes a decimal comma, coordinates still go with a point.
        Dim culture = Globalization.CultureInfo.CurrentCulture
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim fine = patterns.CreatePattern()
        fine.InsertSketch()
        fine.AddPoint(0.5, 1.25)
        fine.AddPoint(2.5, 0.75, 0.5)
        fine.AddPoint(New Double() {1.5, 2.25, 0})
        fine.QuitSketch()
        ' Putting the culture back keeps de-DE from reaching the rest of the test.
        Globalization.CultureInfo.CurrentCulture = culture
        ' The three points span x 0.5..2.5, y 0.75..2.25 and z 0..0.5, which holds only if each
        ' decimal went out with a point.
        Assert.Equal(New Double() {0.5, 2.5, 0.75, 2.25, 0, 0.5}, Size(project, EntityType.pmPattern, fine.Name))
    End Sub

    <Fact>
    Public Sub EngravesTextIntoAPattern()
        Dim project = Open()
        Dim engraving = project.Patterns.CreatePattern()
        engraving.InsertSketch()
        ' Cells 2 wide and 4 high from (10, 5, 2): "-" at 0.5 of the height, then "1" as its flag
        ' and stem, then its foot.
        engraving.WriteText(New Double() {10, 5, 2}, 4, 2, "-1")
        engraving.QuitSketch()
        Assert.Equal(New Double() {10, 13.334, 5, 9, 2, 2}, Size(project, EntityType.pmPattern, engraving.Name))

        engraving.InsertSketch()
        ' Each DeleteSegment drops the latest segment; removing the foot first lowers the greatest
        ' x to 12.667.
        engraving.DeleteSegment()
        Assert.Equal(New Double() {10, 12.667, 5, 9, 2, 2}, Size(project, EntityType.pmPattern, engraving.Name))
        engraving.DeleteSegment()
        ' With the flag and stem gone only the dash remains, flat at y 7, which is 5 plus half the
        ' height of 4.
        Assert.Equal(New Double() {10, 11.334, 7, 7, 2, 2}, Size(project, EntityType.pmPattern, engraving.Name))
        engraving.DeleteSegment()
        engraving.QuitSketch()
        ' With every segment deleted the pattern has no size, so GetEntitySize returns False.
        Assert.False(project.GetEntitySize(EntityType.pmPattern, engraving.Name, 0, 0, 0, 0, 0, 0))
    End Sub

    ' Names lie between a line's first and last quote, a line with one quote is skipped, and only a
    ' star before the name marks the active entity; blocks are refused, as is the last created name
    ' from version 6000 on.
    <Fact>
    Public Sub EntityListRules()
        ' The project name and the toolpath it's both hold a quote inside their outer quotes, and
        ' version 6000 changes what GetLastCreatedEntityName allows.
        Dim project = Open("PROJECT 'Bob's' Version 6000
TOOLPATH 'Plain' *
TOOLPATH 'a*b'
TOOLPATH 'it's'
")
        ' The outputs are seeded with 7 to show that a refused call leaves them untouched.
        Dim count = 7, names As String() = Nothing, active = 7
        Assert.Throws(Of Exception)(Sub() project.GetEntityList(EntityType.pmBlock, count, names, active))
        Assert.Equal(7, count)
        project.GetEntityList(EntityType.pmToolpath, count, names, active)
        ' The star inside 'a*b' is part of the name, not an active mark.
        Assert.Equal(New String() {"Plain", "a*b", "it's"}, names)
        Assert.Equal(0, active)
        Assert.Equal("Plain", project.GetActiveEntityName(EntityType.pmToolpath))
        Assert.Throws(Of Exception)(Function() project.GetLastCreatedEntityName(EntityType.pmToolpath))
    End Sub

    ' The block comes as least and greatest per axis, the others as least corner then greatest
    ' corner; a reply with fewer than six numbers gives False and leaves the outputs alone.
    <Fact>
    Public Sub EntitySizeRules()
        Dim project = Open()
        ' The block needs no name, and its values -10 -5 0 110 65 40 are regrouped per axis.
        Assert.Equal(New Double() {-10, 110, -5, 65, 0, 40}, Size(project, EntityType.pmBlock, ""))
        Assert.Equal(New Double() {0, 100, 0, 50, 0, 30}, Size(project, EntityType.pmBoundary, "B1"))
        Dim x0 = 1.0, x1 = 2.0
        ' Empty has no geometry, so the call returns False.
        Assert.False(project.GetEntitySize(EntityType.pmPattern, "Empty", x0, x1, 0, 0, 0, 0))
        ' The ByRef outputs keep the values they held before the call.
        Assert.Equal({1.0, 2.0}, {x0, x1})
    End Sub

    ' The output file has its slashes turned into backslashes, a toolpath line gives only its first
    ' field, the status stays "Unknown" unless its line splits in two on ":", and activating a name
    ' the cached list lacks leaves no active index.
    <Fact>
    Public Sub NCProgramRules()
        ' Housing ends with a newline, so the appended NC3 line stands on its own.
        Dim project = Open(Housing & "NCPROGRAM 'NC3' Output 'E:/a b/NC3.tap' Toolpaths 'Finish1' Status 'Error: post: failed'")
        Dim nc3 = project.NCprograms(2)
        Assert.Equal("E:\a b\NC3.tap", nc3.OutputFile)
        ' "Error: post: failed" splits into three parts on ":", so the status stays Unknown.
        Assert.Equal("Unknown", nc3.Stats)
        Assert.Equal("Finish1", nc3.AskToolpaths().Single().Name)

        Dim programs = project.NCprograms
        ' A name that no program has raises ArgumentException and leaves NC1 active.
        Assert.Throws(Of ArgumentException)(Sub() programs.ActiveItem = "NC9")
        Assert.Equal("NC1", programs.ActiveItem)
        nc3.Name = "NC4"
        ' programs was read before the rename, so its cached list lacks NC4. Its ActiveIndex
        ' becomes -1 and its ActiveItem "", while a fresh read reports NC4.
        programs.ActiveItem = "NC4"
        Assert.Equal(-1, programs.ActiveIndex)
        Assert.Equal("", programs.ActiveItem)
        Assert.Equal("NC4", project.NCprograms.ActiveItem)
    End Sub
End Class
