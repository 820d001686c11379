' Replacement for ADO's Recordset (ADODB.RecordSet), a Windows COM library that Linux lacks.
' It holds the members MSOffice.ADODB.Recordset calls. Open reads the rows of its SQL through
' the Connection's ODBC connection into memory (a DataTable), a table's rows with their rowid;
' AddNew/Update/Delete write back to the table named after FROM with SQL whose values are
' parameters, each row located by its rowid; Find and Filter take ADO's
' criteria, which are DataTable expressions; Save writes the rows as XML (format 1) or in the
' DataTable's binary serialized form (format 0).

Namespace ADODB

<ProgId("ADODB.RecordSet")>
Public Class Recordset
	Private _table As DataTable
	Private _schema As DataTable
	Private _tableName As String
	Private _rows As New List(Of DataRow)
	Private ReadOnly _rowids As New Dictionary(Of DataRow, Object)
	Private _position As Integer
	Private _filter As Object = 0

	Public Property ActiveConnection As Connection

	Public Sub Open(Source As String, Optional ActiveConnection As Object = Nothing, Optional CursorType As Integer = -1,
	 Optional LockType As Integer = -1)
		Dim from = Regex.Match(Source, "\bFROM\s+(\[[^\]]+\]|[^\s;,()]+)(\s+(AS\s+)?\w+)?\s*(,)?", RegexOptions.IgnoreCase)
		_tableName = from.Groups(1).Value
		' From one table, with or without an alias, each row comes with its rowid, read as the first
		' column and kept aside; a join, a second table or a compound SELECT is read without.
		Dim keyed = Regex.IsMatch(Source, "^\s*SELECT\s+(?!DISTINCT\b)", RegexOptions.IgnoreCase) AndAlso Not from.Groups(4).Success AndAlso
		 Not Regex.IsMatch(Source, "\b(JOIN|UNION|INTERSECT|EXCEPT)\b", RegexOptions.IgnoreCase) AndAlso "table".Equals(
		 Me.ActiveConnection.Command("SELECT type FROM sqlite_master WHERE name = ? COLLATE NOCASE", _tableName.Trim("["c, "]"c)).ExecuteScalar())
		Dim first = If(keyed, 1, 0)
		Using reader = Me.ActiveConnection.Command(If(keyed, Regex.Replace(Source, "^\s*SELECT\s", "SELECT _rowid_, ", RegexOptions.IgnoreCase), Source)).ExecuteReader()
			If reader.FieldCount = 0 Then Return
			_schema = reader.GetSchemaTable()
			If keyed Then _schema.Rows.RemoveAt(0)
			_table = New DataTable("Recordset")
			For i = first To reader.FieldCount - 1
				_table.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
			Next
			Dim values(reader.FieldCount - 1) As Object
			_rowids.Clear()
			While reader.Read()
				reader.GetValues(values)
				_rowids(_table.Rows.Add(values.Skip(first).ToArray())) = If(keyed, values(0), DBNull.Value)
			End While
		End Using
		_table.AcceptChanges()
		_rows.Clear()
		Filter = 0
	End Sub

	''' <summary>A closed recordset raises 3704, as ADO does.</summary>
	Public Sub Close()
		If _table Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
		_table = Nothing
	End Sub

	''' <summary>0 closed, 1 open (ObjectStateEnum).</summary>
	Public ReadOnly Property State As Integer
		Get
			Return If(_table Is Nothing, 0, 1)
		End Get
	End Property

	Public ReadOnly Property Fields As Fields
		Get
			Return New Fields(Me)
		End Get
	End Property

	Friend ReadOnly Property Columns As DataColumnCollection
		Get
			Return _table.Columns
		End Get
	End Property

	''' <summary>What the driver tells of a column: ColumnSize, AllowDBNull, IsLong, IsReadOnly.</summary>
	Friend Function Schema(column As DataColumn) As DataRow
		Return _schema.Rows(column.Ordinal)
	End Function

	''' <summary>The current row; raises 3021 at BOF or EOF or on a deleted row, as ADO does.</summary>
	Friend ReadOnly Property Current As DataRow
		Get
			If BOF OrElse EOF OrElse Not Live(_rows(_position)) Then Throw NoCurrentRecord()
			Return _rows(_position)
		End Get
	End Property

	Private Shared Function NoCurrentRecord() As Exception
		Return New COMException("Either BOF or EOF is True, or the current record has been deleted.", &H800A0BCD)
	End Function

	''' <summary>Writes the current row's pending change, as ADO does before the row changes.</summary>
	Private Sub Pending()
		If Not (BOF OrElse EOF) AndAlso Live(_rows(_position)) Then Update()
	End Sub

	Private Shared Function Live(row As DataRow) As Boolean
		Return row.RowState <> DataRowState.Detached
	End Function

	Public ReadOnly Property BOF As Boolean
		Get
			Return _position < 0 OrElse RecordCount = 0
		End Get
	End Property

	Public ReadOnly Property EOF As Boolean
		Get
			Return _position >= _rows.Count OrElse RecordCount = 0
		End Get
	End Property

	Public ReadOnly Property RecordCount As Integer
		Get
			Return _rows.Where(AddressOf Live).Count()
		End Get
	End Property

	''' <summary>1-based; -2 at BOF, -3 at EOF (PositionEnum).</summary>
	Public Property AbsolutePosition As Integer
		Get
			Return If(BOF, -2, If(EOF, -3, _rows.Take(_position + 1).Where(AddressOf Live).Count()))
		End Get
		Set(value As Integer)
			Go(-1, value)
		End Set
	End Property

	''' <summary>Steps count live rows from position, stopping before the first (BOF) or after
	''' the last (EOF).</summary>
	Private Sub Go(position As Integer, count As Integer)
		Pending()
		Dim direction = Math.Sign(count)
		Do While count <> 0
			position += direction
			If position < 0 OrElse position >= _rows.Count Then Exit Do
			If Live(_rows(position)) Then count -= direction
		Loop
		_position = Math.Max(-1, Math.Min(position, _rows.Count))
	End Sub

	Public Sub Move(NumRecords As Integer)
		If (NumRecords > 0 AndAlso EOF) OrElse (NumRecords < 0 AndAlso BOF) Then Throw NoCurrentRecord()
		Go(_position, NumRecords)
	End Sub

	Public Sub MoveFirst()
		Go(-1, 1)
	End Sub

	Public Sub MoveLast()
		Go(_rows.Count, -1)
	End Sub

	Public Sub MoveNext()
		Move(1)
	End Sub

	Public Sub MovePrevious()
		Move(-1)
	End Sub

	''' <summary>Searches from the current row, SkipRecords rows on, forward (1) or backward (-1);
	''' with no match the position is EOF going forward, BOF going backward.</summary>
	Public Sub Find(Criteria As String, SkipRecords As Integer, SearchDirection As Integer)
		Dim matches As New HashSet(Of DataRow)(_table.Select(Criteria))
		Dim direction = If(SearchDirection < 0, -1, 1)
		Dim position = Math.Min(Math.Max(_position, 0), _rows.Count - 1) + direction * SkipRecords
		Do While position >= 0 AndAlso position < _rows.Count AndAlso Not matches.Contains(_rows(position))
			position += direction
		Loop
		Go(position, 0)
	End Sub

	''' <summary>Criteria as ADO takes them ("Qty > 3 AND Name LIKE 'a*'"); "" or 0 shows all rows.</summary>
	Public Property Filter As Object
		Get
			Return _filter
		End Get
		Set(value As Object)
			Pending()
			_rows = _table.Rows.Cast(Of DataRow)().Intersect(_table.Select(If(TryCast(value, String), ""))).ToList()
			_filter = value
			_position = 0
		End Set
	End Property

	Public Sub AddNew()
		Pending()
		Dim row = _table.NewRow()
		_table.Rows.Add(row)
		_rows.Add(row)
		_position = _rows.Count - 1
	End Sub

	''' <summary>Writes the current row's pending change: INSERT of the fields set on a new row,
	''' which is then read back with its rowid, key and defaults; UPDATE of the changed fields on
	''' an edited one, located by its rowid.</summary>
	Public Sub Update()
		Dim row = Current
		Dim columns = _table.Columns.Cast(Of DataColumn)()
		If row.RowState = DataRowState.Added Then
			Dim given = columns.Where(Function(c) row(c) IsNot DBNull.Value).ToList()
			Dim values = given.Select(Function(c) row(c)).ToArray()
			Execute(If(given.Count = 0, "INSERT INTO " & _tableName & " DEFAULT VALUES",
			 "INSERT INTO " & _tableName & " (" & String.Join(", ", given.Select(Function(c) "[" & c.ColumnName & "]")) &
			 ") VALUES (" & String.Join(", ", given.Select(Function(c) "?")) & ")"), values)
			Dim read(columns.Count()) As Object
			Using reader = ActiveConnection.Command("SELECT _rowid_, " & String.Join(", ", columns.Select(Function(c) "[" & c.ColumnName & "]")) &
			 " FROM " & _tableName & " WHERE _rowid_ = last_insert_rowid()").ExecuteReader()
				reader.Read()
				reader.GetValues(read)
			End Using
			row.ItemArray = read.Skip(1).ToArray()
			_rowids(row) = read(0)
		ElseIf row.RowState = DataRowState.Modified Then
			Dim changed = columns.Where(Function(c) Not row(c).Equals(row(c, DataRowVersion.Original))).ToList()
			If changed.Count > 0 Then
				Execute("UPDATE " & _tableName & " SET " & String.Join(", ", changed.Select(Function(c) "[" & c.ColumnName & "] = ?")) &
				 " WHERE _rowid_ = ?", changed.Select(Function(c) row(c)).Concat({_rowids(row)}).ToArray())
			End If
		End If
		row.AcceptChanges()
	End Sub

	Public Sub Delete(AffectRecords As Integer)
		Dim row = Current
		If row.RowState <> DataRowState.Added Then Execute("DELETE FROM " & _tableName & " WHERE _rowid_ = ?", {_rowids(row)})
		row.Delete()
		row.AcceptChanges()
	End Sub

	''' <summary>Runs a write; one that changes no row raises, as ADO does.</summary>
	Private Sub Execute(sql As String, values() As Object)
		If ActiveConnection.Command(sql, values).ExecuteNonQuery() = 0 Then
			Throw New COMException("Row cannot be located for updating. Some values may have been changed since it was last read.", &H80040E38)
		End If
	End Sub

	''' <summary>Writes the rows the filter shows to a new file: XML with its schema (format 1) or
	''' the binary serialized table (format 0). An existing file raises, as ADO does.</summary>
	Public Sub Save(Destination As String, PersistFormat As Integer)
		Dim rows = _table.Clone()
		For Each row In _rows.Where(AddressOf Live)
			rows.ImportRow(row)
		Next
		Using file As New FileStream(Destination, FileMode.CreateNew)
			If PersistFormat = 1 Then
				rows.WriteXml(file, XmlWriteMode.WriteSchema)
			Else
				rows.RemotingFormat = SerializationFormat.Binary
				Call New BinaryFormatter().Serialize(file, rows)
			End If
		End Using
	End Sub
End Class

Public Class Fields
	Private ReadOnly _records As Recordset

	Friend Sub New(records As Recordset)
		_records = records
	End Sub

	Public ReadOnly Property Count As Integer
		Get
			Return _records.Columns.Count
		End Get
	End Property

	''' <summary>By name or by 0-based index; an unknown one raises 3265, as ADO does.</summary>
	Default Public ReadOnly Property Item(Index As Object) As Field
		Get
			Dim columns = _records.Columns
			Dim column = If(TypeOf Index Is String, columns(CStr(Index)), If(CInt(Index) >= 0 AndAlso CInt(Index) < Count, columns(CInt(Index)), Nothing))
			If column Is Nothing Then Throw New COMException("Item cannot be found in the collection.", &H800A0CC1)
			Return New Field(_records, column)
		End Get
	End Property
End Class

Public Class Field
	Private ReadOnly _records As Recordset
	Private ReadOnly _column As DataColumn

	Friend Sub New(records As Recordset, column As DataColumn)
		_records = records
		_column = column
	End Sub

	Private ReadOnly Property Facts(name As String) As Object
		Get
			Return _records.Schema(_column)(name)
		End Get
	End Property

	Public ReadOnly Property Name As String
		Get
			Return _column.ColumnName
		End Get
	End Property

	Public Property Value As Object
		Get
			Return _records.Current(_column)
		End Get
		Set(value As Object)
			_records.Current(_column) = If(value, DBNull.Value)
		End Set
	End Property

	''' <summary>DataTypeEnum of the column's .NET type.</summary>
	Public ReadOnly Property Type As Integer
		Get
			Select Case System.Type.GetTypeCode(_column.DataType)
				Case TypeCode.Boolean : Return 11
				Case TypeCode.Byte : Return 17
				Case TypeCode.SByte : Return 16
				Case TypeCode.Int16 : Return 2
				Case TypeCode.Int32 : Return 3
				Case TypeCode.Int64 : Return 20
				Case TypeCode.Single : Return 4
				Case TypeCode.Double : Return 5
				Case TypeCode.Decimal : Return 131
				Case TypeCode.DateTime : Return 135
				Case TypeCode.String : Return If(CBool(Facts("IsLong")), 201, 200)
			End Select
			If _column.DataType Is GetType(Guid) Then Return 72
			If _column.DataType Is GetType(TimeSpan) Then Return 134
			Return If(CBool(Facts("IsLong")), 205, 204)
		End Get
	End Property

	Public ReadOnly Property DefinedSize As Integer
		Get
			Return CInt(Facts("ColumnSize"))
		End Get
	End Property

	''' <summary>Length of a text or binary value, else the defined size; 0 for Null.</summary>
	Public ReadOnly Property ActualSize As Integer
		Get
			Dim v = Value
			If v Is DBNull.Value Then Return 0
			If TypeOf v Is String Then Return CStr(v).Length
			If TypeOf v Is Byte() Then Return CType(v, Byte()).Length
			Return DefinedSize
		End Get
	End Property

	''' <summary>FieldAttributeEnum: updatable 4, fixed &amp;H10, nullable &amp;H20 and may be
	''' null &amp;H40, long &amp;H80.</summary>
	Public ReadOnly Property Attributes As Integer
		Get
			Return If(CBool(Facts("IsReadOnly")), 0, 4) Or If(_column.DataType Is GetType(String) OrElse _column.DataType Is GetType(Byte()), 0, &H10) Or
			 If(CBool(Facts("AllowDBNull")), &H60, 0) Or If(CBool(Facts("IsLong")), &H80, 0)
		End Get
	End Property
End Class

End Namespace
