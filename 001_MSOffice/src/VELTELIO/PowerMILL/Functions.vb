' Wraps a late-bound PowerMILL automation object. Application holds the object obtained by
' ConnectToNew or Connect and forwards properties and command strings to it through DoCommand and
' DoCommandEx. Project and NCprograms receive that same application object and read state by
' sending PRINT or SIZE commands and parsing the returned text. In that text, names sit between
' single quotes, and a star before the first quote marks the active item. Connect or ConnectToNew
' must succeed before other members are used, because until then _application is Nothing.
Namespace VELTELIO.PowerMILL
#Region "Application Class"
	Public Class Application
		''' <summary>
		''' Nothing until Connect or ConnectToNew succeeds, and again after Quit or Clear; every
		''' member below calls through it late-bound.
		''' </summary>
		Private _application As Object
		Public Sub New()
			_application = Nothing
		End Sub
		Friend Sub New(ByVal _app As Object)
			_application = _app
		End Sub


		Public Property Visible() As Boolean
			Set
				_application.Visible = value
			End Set
			Get
				Return _application.Visible
			End Get
		End Property


		''' <summary>
		''' Values are distinct powers of two from 1 to 8 and are passed to the application
		''' unchanged as integers.
		''' </summary>
		Public Enum WindowStateType As Integer
			psNormalise = 1
			psMaximise = 2
			psMinimise = 4
			psForeground = 8
		End Enum
		Public Property WindowState() As WindowStateType
			Set
				_application.WindowState = value
			End Set
			Get
				Return _application.WindowState
			End Get
		End Property


		Public ReadOnly Property Version() As Integer
			Get
				Return _application.Version
			End Get
		End Property


		Public ReadOnly Property Busy() As Boolean
			Get
				Return _application.Busy
			End Get
		End Property


		Public Property GuiState() As Boolean
			Get
				Return _application.GuiState
			End Get
			Set(ByVal Value As Boolean)
				_application.GuiState = Value
			End Set
		End Property


		''' <summary>
		''' Each read builds a new Project around the current application object, so nothing is
		''' cached between reads.
		''' </summary>
		Public ReadOnly Property Project() As Project
			Get
				Return New Project(_application)
			End Get
		End Property


		Public Function ConnectToNew() As Boolean

			' CreateObject raises an error rather than returning Nothing when it cannot create the
			' object, so most failures reach the caller as exceptions.
			_application = CreateObject("PowerMill.Application")
			If _application Is Nothing Then Return False

			Return True

		End Function

		Public Function Connect() As Boolean
			' With the path omitted, GetObject attaches to an instance that is already running and
			' raises an error if none is found.
			_application = GetObject(, "PowerMill.Application")
			If _application Is Nothing Then Return False

			Return True

		End Function

		Public Sub DoCommand(ByVal Command As String)
			_application.DoCommand(Command)
		End Sub


		Public Function DoCommandEx(ByVal Command As String) As String
			Dim Message As Object = Nothing
			' Message is filled by reference with the text the command prints.
			_application.DoCommandEx(Command, Message)
			Return CStr(Message)
		End Function

		''' <summary>
		''' GetEntitySize sends these same four commands inline around its SIZE command instead of
		''' calling DialogsOff and DialogsOn.
		''' </summary>
		Public Sub DialogsOff()
			_application.DoCommand("DIALOGS MESSAGE OFF")
			_application.DoCommand("DIALOGS ERROR OFF")

		End Sub

		Public Sub DialogsOn()
			_application.DoCommand("DIALOGS MESSAGE ON")
			_application.DoCommand("DIALOGS ERROR ON")

		End Sub

		Public Sub StopMacro()
			_application.DoCommand("MACRO STOP")
		End Sub

		''' <summary>
		''' GetEntityList sends this exact string before it prints an entity list.
		''' </summary>
		Public Sub EchoCommandOff()
			_application.DoCommand("ECHO OFF DCPDEBUG UNTRACE COMMAND ACCEPT")
		End Sub

		Public Sub EchoCommandOn()
			_application.DoCommand("ECHO ON DCPDEBUG UNTRACE COMMAND ACCEPT")
		End Sub

		Public Sub OpenDynamicForm()
			_application.DoCommand("MENUBARHELP DYNAMIC FORM")
		End Sub

		Public Sub Quit()
			_application.Quit()
			' Dropping the reference means a later Connect or ConnectToNew is needed before any
			' other member is used.
			If _application IsNot Nothing Then _application = Nothing

		End Sub

		''' <summary>
		''' Releases only this wrapper's reference and sends no command, so PowerMILL keeps running.
		''' </summary>
		Public Sub Clear()
			If _application IsNot Nothing Then _application = Nothing
		End Sub


		Public Function AskObject() As Object
			Return _application
		End Function

	End Class

#End Region

#Region "Project Class"
	Public Class Project
		''' <summary>
		''' _pmapp receives every command; _project is read once in New and is only handed back by
		''' AskObject.
		''' </summary>
		Private _pmapp, _project As Object

		Public Enum enumEntityType As Integer
			pmToolpath = 1
			pmPattern = 2
			pmTool = 4
			pmBoundary = 8
			pmWorkplane = 16
			pmFeatureSet = 32
			pmModel = 64
			pmNCProgram = 128
			pmGroup = 256
			pmStockModel = 512
			pmBlock = 1024
			pmLevel = 2048
		End Enum

		Friend Sub New(ByVal _Application As Object)
			_pmapp = _Application
			' Reading Project here needs a connected application object.
			_project = _Application.Project
		End Sub

		Public ReadOnly Property Name() As String
			Get
				Dim Result As Object = Nothing

				_pmapp.DoCommandEx("PRINT VALUE PROJECTNAME", Result)
				' Every CRLF is removed, so "Job\r\n" becomes "Job".
				Return Replace(CStr(Result), vbCrLf, "")
			End Get
		End Property

		Public ReadOnly Property Fullpath() As String
			Get
				Dim Result As Object = Nothing
				Dim Returned As String

				_pmapp.DoCommandEx("PRINT VALUE PROJECTPATH", Result)
				Returned = Replace(CStr(Result), vbCrLf, "")
				' Forward slashes are turned into backslashes, so "a/b/c" becomes "a\b\c".
				Returned = Replace(Returned, "/", "\")

				Return Returned
			End Get
		End Property


		''' <summary>
		''' Each collection property builds a fresh wrapper on every read; NCprograms, for one,
		''' queries PowerMILL in its constructor.
		''' </summary>
		Public ReadOnly Property Toolpaths() As Toolpaths
			Get
				Return New Toolpaths(_pmapp)
			End Get
		End Property

		Public ReadOnly Property Tools() As Tools
			Get
				Return New Tools(_pmapp)
			End Get
		End Property

		Public ReadOnly Property Boundaries() As Boundaries
			Get
				Return New Boundaries(_pmapp)
			End Get
		End Property

		Public ReadOnly Property Workplanes() As Workplanes
			Get
				Return New Workplanes(_pmapp)
			End Get
		End Property

		Public ReadOnly Property StockModels() As StockModels
			Get
				Return New StockModels(_pmapp)
			End Get
		End Property

		Public ReadOnly Property Models() As Models
			Get
				Return New Models(_pmapp)
			End Get
		End Property

		Public ReadOnly Property Patterns() As Patterns
			Get
				Return New Patterns(_pmapp)
			End Get
		End Property

		Public ReadOnly Property FeatureSets() As FeatureSets
			Get
				Return New FeatureSets(_pmapp)
			End Get
		End Property

		Public ReadOnly Property NCprograms() As NCprograms
			Get
				Return New NCprograms(_pmapp)
			End Get
		End Property

		''' <summary>
		''' Combined flag values such as 3 match no case and throw.
		''' </summary>
		Public Function GetEntityIDName(ByVal EntityType As enumEntityType) As String

			Select Case EntityType
				Case enumEntityType.pmToolpath
					Return "TOOLPATH"
				Case enumEntityType.pmTool
					Return "TOOL"
				Case enumEntityType.pmPattern
					Return "PATTERN"
				Case enumEntityType.pmBoundary
					Return "BOUNDARY"
				Case enumEntityType.pmModel
					Return "MODEL"
				Case enumEntityType.pmStockModel
					Return "STOCKMODEL"
				Case enumEntityType.pmWorkplane
					Return "WORKPLANE"
				Case enumEntityType.pmFeatureSet
					Return "FEATURESET"
				Case enumEntityType.pmNCProgram
					Return "NCPROGRAM"
				Case enumEntityType.pmGroup
					Return "GROUP"
				Case enumEntityType.pmBlock
					Return "BLOCK"
				Case enumEntityType.pmLevel
					Return "LEVEL"
				Case Else
					Throw New System.Exception("Invalid entity type.")
			End Select

		End Function

		Public Function GetActiveEntityName(ByVal EntityType As enumEntityType) As String
			Dim Index As Integer
			Dim Names() As String = Nothing
			Dim ListLength As Integer

			' Index is -1 when no listed line is starred, which yields the empty string.
			Call GetEntityList(EntityType, ListLength, Names, Index)

			If Index = -1 Then
				Return ""
			Else
				Return Names(Index)
			End If


		End Function

		Public Sub GetEntityList(ByVal EntityType As enumEntityType, ByRef Number As Integer, ByRef List() As String, ByRef ActiveID As Integer)
			Dim ID As String
			Dim i As Integer
			Dim CloseQuote As Integer
			Dim OpenQuote As Integer
			Dim EntArray() As String
			Dim ListMessage As Object = Nothing
			Dim Starloc As Integer

			If EntityType = enumEntityType.pmBlock Then Throw New System.Exception(GetEntityIDName(EntityType) & ": Invalid entity type.")

			' Outputs are reset first, so a listing with no quoted lines leaves Number 0, List
			' Nothing and ActiveID -1.
			Number = 0
			List = Nothing
			ActiveID = -1

			ID = GetEntityIDName(EntityType)


			_pmapp.DoCommand("ECHO OFF DCPDEBUG UNTRACE COMMAND ACCEPT")

			_pmapp.DoCommandEx("PRINT ENTITY " & ID, ListMessage)

			' Splitting on CR alone leaves any LF at the start of the next piece; only the quoted
			' part is taken, so this has no effect.
			EntArray = ListMessage.ToString.Split(ControlChars.Cr)

			For i = LBound(EntArray) To UBound(EntArray)

				OpenQuote = EntArray(i).IndexOf("'")

				' OpenQuote must be above 0, so a line needs at least one character before its
				' first quote.
				If OpenQuote > 0 Then

					CloseQuote = EntArray(i).LastIndexOf("'")
					If CloseQuote > OpenQuote Then
						ReDim Preserve List(Number)
						' The name runs from the first quote to the last. For "* 'Rough 1'",
						' OpenQuote is 2 and CloseQuote is 10, so Substring(3, 7) gives "Rough 1".
						List(Number) = EntArray(i).Substring(OpenQuote + 1, CloseQuote - OpenQuote - 1)
						Starloc = EntArray(i).IndexOf("*")
						' The star must come before the opening quote, so a star inside a name
						' does not mark it active.
						If Starloc <> -1 And Starloc < OpenQuote Then
							ActiveID = Number
						End If
						Number = Number + 1
					End If
				End If

			Next

		End Sub

		Public Function GetEntitySize(ByVal EntityType As enumEntityType, ByVal Name As String, ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double, ByRef ZMin As Double, ByRef ZMax As Double) As Boolean

			Dim Result() As Double
			Dim ReturnMessage As Object = Nothing
			Dim ReturnedValue As String
			Dim Split() As String
			Dim i, j As Integer

			_pmapp.DoCommand("DIALOGS MESSAGE OFF")
			_pmapp.DoCommand("DIALOGS ERROR OFF")

			Select Case EntityType
				Case enumEntityType.pmToolpath
					_pmapp.DoCommandEx("SIZE TOOLPATH '" & Name & "'", ReturnMessage)
				Case enumEntityType.pmBoundary
					_pmapp.DoCommandEx("SIZE BOUNDARY '" & Name & "'", ReturnMessage)
				Case enumEntityType.pmPattern
					_pmapp.DoCommandEx("SIZE PATTERN '" & Name & "'", ReturnMessage)
				Case enumEntityType.pmBlock
					' Block and Model ignore Name and size the whole block or model.
					_pmapp.DoCommandEx("SIZE BLOCK", ReturnMessage)
				Case enumEntityType.pmFeatureSet
					_pmapp.DoCommandEx("SIZE FEATURESET '" & Name & "'", ReturnMessage)
				Case enumEntityType.pmModel
					_pmapp.DoCommandEx("SIZE MODEL", ReturnMessage)
				Case Else
					Throw New System.Exception("Invalid entity type.")
			End Select
			_pmapp.DoCommand("DIALOGS MESSAGE ON")
			_pmapp.DoCommand("DIALOGS ERROR ON")

			' Line breaks and tabs become spaces so a single split yields the tokens. Empty tokens
			' fail to parse and are skipped.
			ReturnedValue = ReturnMessage.ToString.Replace(vbCrLf, " ").Replace(vbTab, " ")

			Split = ReturnedValue.Split(" "c)

			' The character count is an upper bound on the number of tokens, so j cannot overrun.
			' The array is trimmed to j entries afterwards.
			ReDim Result(ReturnedValue.Length - 1)

			j = 0
			For i = 0 To Split.Length - 1
				' With the invariant culture, "1.5" parses the same under any locale. Non-numeric
				' words in the reply are skipped, and the numbers keep their order.
				If Double.TryParse(Split(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Result(j)) Then
					j = j + 1
				End If
			Next
			ReDim Preserve Result(j - 1)

			' With fewer than six numbers, the ByRef outputs are left untouched.
			If j < 6 Then
				Return False
			End If

			' Block replies give min/max pairs per axis; the others give three minima and then
			' three maxima. For example, 0 0 -5 100 50 0 gives XMin 0, YMin 0, ZMin -5, XMax 100,
			' YMax 50, ZMax 0.
			If EntityType = enumEntityType.pmBlock Then
				XMin = Result(0)
				XMax = Result(1)
				YMin = Result(2)
				YMax = Result(3)
				ZMin = Result(4)
				ZMax = Result(5)
			Else
				XMin = Result(0)
				YMin = Result(1)
				ZMin = Result(2)
				XMax = Result(3)
				YMax = Result(4)
				ZMax = Result(5)
			End If

			Return True
		End Function

		Public Function GetLastCreatedEntityName(ByVal EntityType As enumEntityType) As String
			Dim Index As Integer
			Dim Names() As String = Nothing
			Dim ListLength As Integer

			' Throws for any Version of 6000 or more.
			If _pmapp.Version >= 6000 Then Throw New Exception("Not supported in PowerMILL6.0")

			Call GetEntityList(EntityType, ListLength, Names, Index)

			If (ListLength = 0) Then
				Return ""
			Else
				' The last listed name is taken, so the result depends on the order PowerMILL
				' prints.
				Return Names(ListLength - 1)
			End If

		End Function

		Public Sub Claim()
			_pmapp.DoCommand("PROJECT CLAIM")

		End Sub


		Public Function AskObject() As Object
			Return _project
		End Function

		Public Function AskParentObject() As Object
			Return _pmapp
		End Function
	End Class

	''' <summary>
	''' Holds a snapshot of NC program names taken by Refresh in the constructor. Changes made in
	''' PowerMILL afterwards are not seen until Refresh is called again.
	''' </summary>
	Public Class NCprograms
		Private names() As String
		Private intActive As Integer
		Private _pmapp As Object

		Public Sub New(ByVal _application As Object)
			_pmapp = _application
			Refresh()
		End Sub

		Public ReadOnly Property Count() As Integer
			Get
				' Refresh always assigns at least an empty array, so Count is 0 when there are no
				' programs.
				Return names.Length
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As NCprogram
			Get
				' The index goes straight into the array, so an out-of-range index throws.
				Return New NCprogram(_pmapp, names(index))
			End Get
		End Property

		Public Property ActiveItem() As String
			Get
				If intActive < 0 Then
					Return ""
				End If

				Return names(intActive)
			End Get
			Set(ByVal Value As String)
				_pmapp.DoCommand("ACTIVATE NCPROGRAM '" & Value & "'")
				' The command is sent first and the name is then looked up in the snapshot; a name
				' not in the snapshot sets -1, and ActiveItem then returns "".
				intActive = Array.IndexOf(names, Value)
			End Set
		End Property

		Public Property ActiveIndex() As Integer
			Get
				Return intActive
			End Get
			Set(ByVal Value As Integer)
				' names(Value) is evaluated before the command is sent, so an invalid index throws
				' before PowerMILL is told anything.
				_pmapp.DoCommand("ACTIVATE NCPROGRAM '" & names(Value) & "'")
				intActive = Value
			End Set
		End Property

		Public Function IndexOf(ByVal progname As String) As Integer
			Return Array.IndexOf(names, progname)
		End Function

		Public Function IndexOf(ByVal _prog As NCprogram) As Integer
			Return Array.IndexOf(names, _prog.Name)
		End Function

		Public Function AskParentObject() As Object
			Return _pmapp
		End Function

		Public Function ToArry() As NCprogram()
			Dim result(names.Length - 1) As NCprogram
			Dim i As Integer

			For i = 0 To names.Length - 1
				result(i) = New NCprogram(_pmapp, names(i))
			Next
			Return result
		End Function

		''' <summary>
		''' Lines are split on CRLF and reading starts at index 1, so the first line is never taken
		''' as a name. Any exception is raised to the caller.
		''' </summary>
		Public Sub Refresh()
			Try
				Dim ret As Object = Nothing
				Dim lines() As String
				Dim i As Integer
				Dim startind, endind As Integer
				_pmapp.DoCommandEx("PRINT ENTITY NCPROGRAM", ret)
				lines = Split(CType(ret, String), vbCrLf)
				i = 0
				intActive = -1
				names = New String() {}
				For m As Integer = 1 To lines.Length - 1
					' InStr is 1-based and returns 0 when not found. For "* 'NC1'", startind is 3
					' and endind is 7, so Mid(line, 4, 3) gives "NC1".
					startind = InStr(lines(m), "'")
					endind = InStrRev(lines(m), "'")
					If startind > 0 And endind > 0 And endind > startind Then
						i = i + 1
						ReDim Preserve names(i - 1)
						names(i - 1) = Mid(lines(m), startind + 1, endind - startind - 1)
						' As in GetEntityList, only a star before the opening quote marks the
						' active program.
						If InStr(lines(m), "*") > 0 And InStr(lines(m), "*") < startind Then
							intActive = i - 1
						End If
					End If
				Next
			Catch ex As Exception
				Throw
			End Try

		End Sub

	End Class


#End Region


End Namespace
