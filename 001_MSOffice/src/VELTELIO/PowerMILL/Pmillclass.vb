Namespace VELTELIO.PowerMILL

Public Class FeatureSet

 Private _pmapp As Object
 Private _FeatureSet As Object

 Friend Sub New(ByVal _application As Object, ByVal FeatureSet_object As Object)
  _pmapp = _application
  _FeatureSet = FeatureSet_object

 End Sub

 Public Function AskObject() As Object
  AskObject = _FeatureSet
 End Function

 Public Function AskParentObject() As Object
  AskParentObject = _pmapp
 End Function

End Class

Public Class NCprogram

 Private _pmapp As Object
 Private _name As String
 ''' <summary>
 ''' Cached values for the program named by _name; each is overwritten only by Refresh, so they can
 ''' lag behind the application until Refresh runs again.
 ''' </summary>
 Private _outputfile As String
 Private _optionalfile As String
 Private _Stats As String
 ''' <summary>
 ''' Toolpath names read by Refresh, in printed order; ReDim with an upper bound of -1 leaves it as
 ''' an empty array, so AskToolpaths returns an empty array when the printout is short.
 ''' </summary>
 Private nctoolpath() As String

 Friend Sub New(ByVal _application As Object, ByVal ncName As String)
  _pmapp = _application
  _name = ncName
  _outputfile = ""
  _optionalfile = ""
  _Stats = "Unknown"
  ' Fills the file names, toolpath names and status from the application.
  Me.Refresh()
 End Sub

 Public Property Name() As String
  Get
   Name = _name
  End Get
  Set(ByVal Value As String)
   ' The application is renamed first, so the local name changes only after the command returns.
   _pmapp.DoCommand("RENAME NCProgram '" & _name & "' '" & Value & "'")
   _name = Value
  End Set
 End Property

 Public ReadOnly Property OutputFile() As String
  Get
   OutputFile = _outputfile
  End Get
 End Property

 Public ReadOnly Property OptionalFile() As String
  Get
   OptionalFile = _optionalfile
  End Get
 End Property

 Public ReadOnly Property Stats() As String
  Get
   Stats = _Stats
  End Get
 End Property

 Public ReadOnly Property ToolpathStats() As ToolpathStats
  Get
   ' The program is activated and its stats form opened before the constructor reads the form
   ' values; the constructor closes the form again.
   _pmapp.DoCommand("ACTIVATE NCPROGRAM '" & _name & "'")
   _pmapp.DoCommand("UNDRAW ALL")
   _pmapp.DoCommand("FORM NCPROGRAMSTATS")
   ' Each read builds a new snapshot and re-runs the commands, so the chosen program stays active
   ' in the application afterwards and nothing is cached here.
   Return New ToolpathStats(_pmapp)
  End Get
 End Property

 Public Function AskToolpaths() As Toolpath()
  ' The result follows the order of the names from the last Refresh.
  Dim toolpaths(nctoolpath.Length - 1) As Toolpath
  ' A new collection is built on every call and each stored name is looked up in it one by one.
  Dim TP_coll As New Toolpaths(_pmapp)
  For i As Integer = 0 To nctoolpath.Length - 1
   toolpaths(i) = TP_coll.GetToolpath(nctoolpath(i))
  Next i
  AskToolpaths = toolpaths
 End Function

 Public Function AskParentObject() As Object
  AskParentObject = _pmapp
 End Function

 Public Sub Refresh()
  Dim output As Object = Nothing
  Dim strs() As String
  _pmapp.DoCommandEx("EDIT NCPROGRAM '" & _name & "' PRINT", output)
  ' The printout arrives as an Object and is converted to String for Split, so lines must be
  ' separated by CR LF to be found.
  strs = Split(output, vbCrLf)
  ' Length-11 is the upper bound, which matches the loop below: 10 lines give Max(-1, -1), an
  ' empty array with no names read.
  ReDim nctoolpath(Math.Max(strs.Length - 11, -1))
  If strs.Length > 9 Then
   ' Takes the text after the first space and turns forward slashes into backslashes.
   _outputfile = Replace(Trim(Mid(strs(2), InStr(strs(2), " "))), "/", "\")
   ' Unlike the output file, slashes here are kept exactly as printed.
   _optionalfile = Trim(Mid(strs(3), InStr(strs(3), " ")))
   For i As Integer = 0 To strs.Length - 11
    ' Only the first tab-separated field of a toolpath line is kept as its name.
    nctoolpath(i) = Trim(Split(strs(i + 7), vbTab)(0))
   Next
   Dim Statsstr() As String
   ' The status is replaced only when that line splits into exactly two parts on ":"; otherwise it
   ' keeps its previous value, which starts as "Unknown".
   Statsstr = Split(strs(strs.Length - 2), ":")
   ' For example, a status line "A: B" gives "B", while "A: B: C" splits into three parts and is
   ' ignored.
   If Statsstr.Length = 2 Then _Stats = Trim(Statsstr(1))
  End If
 End Sub
End Class

Public Class Block

 Private _pmapp As Object
 Private _Block As Object

 Friend Sub New(ByVal _application As Object, ByVal Block_object As Object)
  _pmapp = _application
  _Block = Block_object
 End Sub

 Public Function AskObject() As Object
  AskObject = _Block
 End Function

 Public Function AskParentObject() As Object
  AskParentObject = _pmapp
 End Function

End Class

''' <summary>
''' Snapshot of the statistics form, read once in the constructor and never changed. The form must
''' already be open, as NCprogram.ToolpathStats arranges before it constructs this. Lengths and the
''' lift count are parsed as plain numbers, and every time value goes through Asktime, so times are
''' in minutes.
''' </summary>
Public Class ToolpathStats

 ''' <summary>
 ''' The zero initialisers run before the constructor body, which then overwrites every field or
 ''' throws.
 ''' </summary>
 Public ReadOnly RapidLength As Double = 0
 Public ReadOnly PlungeLength As Double = 0
 Public ReadOnly RampLength As Double = 0
 Public ReadOnly OthersLength As Double = 0
 Public ReadOnly LdLnkTotalLength As Double = 0
 Public ReadOnly LinCutLength As Double = 0
 Public ReadOnly ArcCutLength As Double = 0
 Public ReadOnly TotalCutLength As Double = 0
 Public ReadOnly Length As Double = 0
 Public ReadOnly RapidTime As Double = 0
 Public ReadOnly PlungeTime As Double = 0
 Public ReadOnly RampTime As Double = 0
 Public ReadOnly OthersTime As Double = 0
 Public ReadOnly LdLnkTotalTime As Double = 0
 Public ReadOnly LinCutTime As Double = 0
 Public ReadOnly ArcCutTime As Double = 0
 Public ReadOnly TotalCutTime As Double = 0
 Public ReadOnly Time As Double = 0
 Public ReadOnly Lifts As Double = 0

 Friend Sub New(ByVal app As Object)
  ' ReadOnly fields may only be set here. If any command or conversion throws, the form is
  ' cancelled and the error raised.
  Try
   Dim output As Object = Nothing
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.RapidLength", output)
   ' The invariant culture makes "12.5" parse with a dot decimal whatever the machine's regional
   ' settings.
   RapidLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.PlungeLength", output)
   PlungeLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.RampLength", output)
   RampLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.OthersLength", output)
   OthersLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.LdLnkTotalLength", output)
   LdLnkTotalLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.LinCutLength", output)
   LinCutLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.ArcCutLength", output)
   ArcCutLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.TotalCutLength", output)
   TotalCutLength = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.Length", output)
   Length = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.RapidTime", output)
   ' output is passed as Object to a String parameter and is converted implicitly.
   RapidTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.PlungeTime", output)
   PlungeTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.RampTime", output)
   RampTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.OthersTime", output)
   OthersTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.LdLnkTotalTime", output)
   LdLnkTotalTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.LinCutTime", output)
   LinCutTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.ArcCutTime", output)
   ArcCutTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.TotalCutTime", output)
   TotalCutTime = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.Time", output)
   Time = Asktime(output)
   app.DoCommandEx("PRINT FORMVALUE ToolpathStats.Lifts", output)
   Lifts = Convert.ToDouble(output, Globalization.CultureInfo.InvariantCulture)
   ' The form is cancelled on the success path too, so it is closed whether reading finishes or
   ' fails.
   app.DoCommand("TOOLPATHSTATS CANCEL")
  Catch ex As Exception
   app.DoCommand("TOOLPATHSTATS CANCEL")
   ' A bare Throw rethrows the original exception with its stack trace after the form is closed.
   Throw
  End Try
 End Sub

 ''' <summary>
 ''' Parses "h:m:s" into minutes, e.g. "01:30:30" gives 60*1 + 30 + 30/60 = 90.5. Any text that does
 ''' not split into exactly three fields gives 0.
 ''' </summary>
 Private Function Asktime(ByVal str As String) As Double
  Asktime = 0.0
  Dim strs() As String
  strs = Split(str, ":")
  If strs.Length = 3 Then Asktime = 60.0 * Convert.ToDouble(strs(0), Globalization.CultureInfo.InvariantCulture) +
   Convert.ToDouble(strs(1), Globalization.CultureInfo.InvariantCulture) + Convert.ToDouble(strs(2), Globalization.CultureInfo.InvariantCulture) / 60.0
 End Function

End Class

''' <summary>
''' Wraps a tool object; the application argument is accepted but not stored, so unlike FeatureSet
''' and Block there is no AskParentObject.
''' </summary>
Public Class Tool

 Private _Tool As Object

 Friend Sub New(ByVal _application As Object, ByVal Tool_object As Object)
  _Tool = Tool_object

 End Sub

 Public Function AskObject() As Object
  AskObject = _Tool
 End Function

End Class

''' <summary>
''' Wraps a workplane object; as in Tool, the application argument is ignored and only the object is
''' returned by AskObject.
''' </summary>
Public Class Workplane

 Private _Workplane As Object

 Friend Sub New(ByVal _application As Object, ByVal Workplane_object As Object)
  _Workplane = Workplane_object

 End Sub

 Public Function AskObject() As Object
  AskObject = _Workplane
 End Function

End Class

''' <summary>
''' Wraps a feed-rate object in the same way as Tool, keeping only the object passed in and
''' returning it from AskObject.
''' </summary>
Public Class ToolpathFeedRate

 Private _ToolpathFeedRate As Object

 Friend Sub New(ByVal _application As Object, ByVal ToolpathFeedRate_object As Object)
  _ToolpathFeedRate = ToolpathFeedRate_object

 End Sub

 Public Function AskObject() As Object
  AskObject = _ToolpathFeedRate
 End Function

End Class

End Namespace
