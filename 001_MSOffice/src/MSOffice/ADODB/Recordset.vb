' Wraps a late-bound ADO Recordset COM object so callers can open query results, move a cursor
' over them, read and write field values, search, filter and save rows to a file. Every member
' forwards to the one object held in _Recordset, which the constructor creates and Dispose
' releases. A caller first sets ActiveConnection, then calls one of the Open methods, then
' navigates and reads or edits rows, calling Update after AddNew or field assignments. Find stores
' its criteria and direction so that FindNext can repeat the same search.
Namespace MSOffice.ADODB
Public Class Recordset
	''' <summary>
	''' The value is handed to ADO unchanged as the cursor type, so -1, the default for Open and
	''' OpenSource, leaves the choice to the provider.
	''' </summary>
	Public Enum CursorType
		OpenUnspecified = -1
		OpenForwardOnly = 0
		OpenKeyset = 1
		OpenDynamic = 2
		OpenStatic = 3
	End Enum

	''' <summary>
	''' The numbers match the field type codes ADO reports, which lets ItemType convert a field's
	''' Type straight to this enum.
	''' </summary>
	Public Enum DataType
		adEmpty = 0
		adTinyInt = 16
		adSmallInt = 2
		adInteger = 3
		adBigInt = 20
		adUnsignedTinyInt = 17
		adUnsignedSmallInt = 18
		adUnsignedInt = 19
		adUnsignedBigInt = 21
		adSingle = 4
		adDouble = 5
		adCurrency = 6
		adDecimal = 14
		adNumeric = 131
		adBoolean = 11
		adError = 10
		adUserDefined = 132
		adVariant = 12
		adIDispatch = 9
		adIUnknown = 13
		adGUID = 72
		adDate = 7
		adDBDate = 133
		adDBTime = 134
		adDBTimeStamp = 135
		adBSTR = 8
		adChar = 129
		adVarChar = 200
		adLongVarChar = 201
		adWChar = 130
		adVarWChar = 202
		adLongVarWChar = 203
		adBinary = 128
		adVarBinary = 204
		adLongVarBinary = 205
		adChapter = 136
		adFileTime = 64
		adPropVariant = 138
		adVarNumeric = 139
		adArray = 8192
	End Enum


	Public Sub New()
		' CreateObject binds late, so every later call on _Recordset is resolved at run time, and
		' a misspelled member only fails when that line runs.
		_Recordset = CreateObject("ADODB.RecordSet")
		If _Recordset Is Nothing Then
			Throw New Exception("数据库驱动初始化失败！")
		End If
	End Sub

	Private _Connection As Connection
	Private _Recordset As Object
	Public Property ActiveConnection() As Connection
		Get
			Return _Connection
		End Get
		Set(ByVal value As Connection)
			_Connection = value
			' Open passes no connection argument, so this must be set before any Open call. The
			' getter returns the stored wrapper, not the COM object.
			_Recordset.ActiveConnection = value.ConnectionObject
		End Set
	End Property

	''' <summary>
	''' 根据SQL语句转载ADO.RECORDSET,这是ADO中最重要的一个方法
	''' </summary>
	Public Function Open(ByVal CommandText As String, Optional ByVal CursorType As CursorType = CursorType.OpenUnspecified) As Boolean
		' Unlike Update and the Move methods, errors from a bad query are not caught and reach the
		' caller. Each Open method passes 3 as the lock argument and returns True for any State
		' other than 0.
		_Recordset.Open(CommandText, , CursorType, 3)
		Return _Recordset.State <> 0
	End Function


	Public Function OpenSource(ByVal Source As String, Optional ByVal CursorType As CursorType = CursorType.OpenUnspecified) As Boolean
		Dim commandText As String
		' Source is appended verbatim, so it may be a table name or any text valid after FROM; for
		' example, "Orders" gives "SELECT * FROM Orders".
		commandText = "SELECT * FROM " & Source

		_Recordset.Open(commandText, , CursorType, 3)
		Return _Recordset.State <> 0
	End Function

	''' <summary>
	''' 根据Source加载表，并按照特定顺序排列记录。
	''' </summary>
	Public Function OpenByOrder(ByVal Source As String, order As String) As Boolean
		Dim commandText As String
		' For example, Source "Orders" and order "Total DESC" give "SELECT * FROM Orders ORDER BY
		' Total DESC".
		commandText = "SELECT * FROM " & Source & " ORDER BY " & order
		' The cursor type is fixed as keyset instead of coming from the caller, so moving
		' backwards stays possible.
		_Recordset.Open(commandText, , CursorType.OpenKeyset, 3)
		Return _Recordset.State <> 0
	End Function

	Public Function OpenByWhere(ByVal Source As String, where As String) As Boolean
		Dim commandText As String
		' For example, "Orders" and "Total > 5" give "SELECT * FROM Orders WHERE Total > 5". The
		' cursor is again fixed as keyset.
		commandText = "SELECT * FROM " & Source & " WHERE " & where
		_Recordset.Open(commandText, , CursorType.OpenKeyset, 3)
		Return _Recordset.State <> 0
	End Function

	''' <summary>
	''' 按照ID的顺序打开Recordset
	''' </summary>
	Public Function OpenByID(ByVal Source As String) As Boolean
		Dim commandText As String
		' Only the ID column is selected and no ORDER BY is added, so ItemCount is 1 afterwards
		' and rows come in whatever order the source returns.
		commandText = "SELECT ID FROM " & Source
		_Recordset.Open(commandText, , CursorType.OpenKeyset, 3)
		Return _Recordset.State <> 0
	End Function

	Public Sub Close()
		_Recordset.Close()
	End Sub

	Public Sub AddNew()
		_Recordset.AddNew()
	End Sub

	Public Function Update() As Boolean
		Try
			' Any error is discarded and reported only as False, so a caller cannot tell why a
			' write was rejected.
			_Recordset.Update()
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public Sub Delete(Optional ByVal AffectRecords As Integer = 1)
		' The count is passed to ADO's Delete as its first argument. The default 1 affects only
		' the current record.
		_Recordset.Delete(AffectRecords)
	End Sub


	''' <summary>
	''' 取得纪录的字段，可以赋值，设置
	''' </summary>
	Default Public Property Item(ByVal filedName As String) As Object
		Get
			' As the default property, it lets a caller write rs("Name") to read or assign a field
			' by name.
			Return _Recordset.Fields.Item(filedName).Value
		End Get
		Set(ByVal value As Object)
			_Recordset.Fields.Item(filedName).Value = value
		End Set
	End Property

	''' <summary>
	''' 按照顺序赋值，这个ID是以0为起始顺序，并不一定存在这个ID
	''' </summary>
	Default Public Property Item(ByVal ID As Integer) As Object
		Get
			' The index is zero-based. An index past ItemCount - 1 raises the COM error instead of
			' returning Nothing.
			Return _Recordset.Fields.Item(ID).Value
		End Get
		Set(ByVal value As Object)
			_Recordset.Fields.Item(ID).Value = value
		End Set
	End Property

	Public ReadOnly Property ItemCount() As Integer
		Get
			Return _Recordset.Fields.Count
		End Get
	End Property

	''' <remarks>
	''' ADO.RECORDSET的数据打包成XML格式，一个XML格式字符串可以很方便在网络上传输，然后解包。
	''' 
	''' 弱点是属性有限，非全面属性，而且转换速度比较慢。
	''' </remarks>
	Public Sub SaveAsXML(ByVal xmlFile As String)
		' The format argument is 1 here and 0 in SaveAsADTG; the file path is passed unchanged.
		_Recordset.Save(xmlFile, 1)
	End Sub

	''' <remarks>
	''' ADO.RECORDSET的数据打包成ADTG格式，一个XML格式字符串可以很方便在网络上传输，然后解包。
	''' 
	''' 弱点是属性有限，非全面属性，而且转换速度比较慢。
	''' </remarks>
	Public Sub SaveAsADTG(ByVal adtgFile As String)
		_Recordset.Save(adtgFile, 0)
	End Sub

	''' <summary>
	''' 使用Move方法请一定要注意方向，从上面看下面是现NEXT的，因此你要进行PREVIOUS方法的MOVE，需要传入负数，而root.move(-2)其最后一个只会到-1，不会真的移动2个
	''' </summary>
	Public Function Move(ByVal NumRecords As Integer) As Boolean
		Try
			' Any error from the move, for example stepping further when the cursor is already
			' past the last record, becomes False. The same holds for the four Move methods below.
			_Recordset.Move(NumRecords)
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public Function MoveFirst() As Boolean
		Try
			_Recordset.MoveFirst()
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public Function MoveLast() As Boolean
		Try
			_Recordset.MoveLast()
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public Function MoveNext() As Boolean
		Try
			_Recordset.MoveNext()
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public Function MovePrevious() As Boolean
		Try
			_Recordset.MovePrevious()
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	Public ReadOnly Property ItemName(ByVal ID As Integer) As String
		Get
			Return _Recordset.Fields.Item(ID).Name
		End Get
	End Property

	Public ReadOnly Property ItemAttributes(ByVal ID As Integer) As Integer
		Get
			Return _Recordset.Fields.Item(ID).Attributes
		End Get
	End Property

	Public ReadOnly Property ItemAttributes(ByVal filedName As String) As Integer
		Get
			Return _Recordset.Fields.Item(filedName).Attributes
		End Get
	End Property

	Public ReadOnly Property ItemDefinedSize(ByVal ID As Integer) As Integer
		Get
			Return _Recordset.Fields.Item(ID).DefinedSize
		End Get
	End Property

	Public ReadOnly Property ItemDefinedSize(ByVal filedName As String) As Integer
		Get
			Return _Recordset.Fields.Item(filedName).DefinedSize
		End Get
	End Property

	Public ReadOnly Property ItemActualSize(ByVal ID As Integer) As Integer
		Get
			Return _Recordset.Fields.Item(ID).ActualSize
		End Get
	End Property

	Public ReadOnly Property ItemActualSize(ByVal filedName As String) As Integer
		Get
			Return _Recordset.Fields.Item(filedName).ActualSize
		End Get
	End Property

	Public ReadOnly Property ItemType(ByVal ID As Integer) As DataType
		Get
			' The integer code is converted to DataType. A code the enum does not list still comes
			' through as its number.
			Return _Recordset.Fields.Item(ID).Type
		End Get
	End Property

	Public ReadOnly Property ItemType(ByVal filedName As String) As DataType
		Get
			Return _Recordset.Fields.Item(filedName).Type
		End Get
	End Property

	Public ReadOnly Property ItemIsNothing(ByVal ID As Integer) As Boolean
		Get
			' IsDBNull tests only for the database null value, so an empty string or zero gives
			' False.
			Return IsDBNull(_Recordset.Fields.Item(ID).Value)
		End Get
	End Property

	Public ReadOnly Property ItemIsNothing(ByVal filedName As String) As Boolean
		Get
			Return IsDBNull(_Recordset.Fields.Item(filedName).Value)
		End Get
	End Property

	''' <summary>
	''' These are written only by Find and read by FindNext, so FindNext needs an earlier Find call.
	''' </summary>
	Private _Condition As String
	Private _Direction As Integer

	''' <param name="SearchDirection">adSearchForward</param>
	Public Function Find(ByVal Criteria As String, Optional ByVal SearchDirection As Integer = 1) As Boolean
		_Condition = Criteria
		_Direction = SearchDirection
		' A skip count of 0 lets the current record itself match. When nothing matches, direction
		' 1 leaves the cursor at EOF and other directions leave it at BOF, which is what the
		' return value tests.
		_Recordset.Find(Criteria, 0, SearchDirection)
		Return If(SearchDirection = 1, Not _Recordset.EOF, Not _Recordset.BOF)
	End Function


	Public Function FindNext() As Boolean
		' A skip count of 1 starts the search one record past the current match, so the same row
		' is not found twice.
		_Recordset.Find(_Condition, 1, _Direction)
		Return If(_Direction <> 1, Not _Recordset.BOF, Not _Recordset.EOF)
	End Function

	Public Property Filter As String
		Get
			' ToString turns the late-bound Filter value into a String.
			Return _Recordset.Filter.ToString
		End Get
		Set(value As String)
			_Recordset.Filter = value
		End Set
	End Property

	Public ReadOnly Property IsOpen As Boolean
		Get
			' This is True only for State 1, while the Open methods count any nonzero State as
			' success.
			Return _Recordset.State = 1
		End Get
	End Property

	Public ReadOnly Property State As Integer
		Get
			Return _Recordset.State
		End Get
	End Property

	Public ReadOnly Property RecordCount As Integer
		Get
			' ADO may report -1 when it cannot determine the count, as with forward-only cursors.
			Return _Recordset.RecordCount
		End Get
	End Property

	Public ReadOnly Property BOF As Boolean
		Get
			Return _Recordset.BOF
		End Get
	End Property

	Public ReadOnly Property EOF As Boolean
		Get
			Return _Recordset.EOF
		End Get
	End Property

	Public Property AbsolutePosition As Integer
		Get
			Return _Recordset.AbsolutePosition
		End Get
		Set(value As Integer)
			_Recordset.AbsolutePosition = value
		End Set
	End Property

	Public Sub Dispose()
		' Close is called only when the recordset is not already closed. Clearing the reference
		' afterwards makes any later member call fail.
		If _Recordset.State <> 0 Then _Recordset.Close()
		_Recordset = Nothing
	End Sub

End Class
End Namespace
