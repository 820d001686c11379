' Replacement for ADO's Connection (ADODB.Connection), a Windows COM library that Linux lacks.
' It holds the members MSOffice.ADODB.Connection calls and hands the work on to System.Data.Odbc
' over unixODBC and the SQLite ODBC driver, which odbcinst.ini in this folder registers under
' the driver names the library writes (point ODBCSYSINI at this folder):
' - ODBC strings are passed on, the file named by DBQ= going to the driver as Database=;
' - OLE DB strings (Jet 4.0, ACE 12.0; Data Source=file) open the file through the Access driver
'   name. Access's own file format can't be written here: an Access database is an SQLite file,
'   which must exist;
' - a spreadsheet source (the Excel driver, or Extended Properties='Excel ...') is read with
'   ClosedXML into an in-memory SQLite database, one table [Sheet1$] per sheet, the first row
'   giving the column names; changes stay in memory.

Namespace ADODB

<ProgId("ADODB.Connection")>
Public Class Connection
	Private _odbc As OdbcConnection
	Private _transaction As OdbcTransaction
	Private _provider As String = "MSDASQL"

	''' <summary>ConnectModeEnum; kept for the caller, SQLite opens every file read-write.</summary>
	Public Property Mode As Integer
	Public Property ConnectionTimeout As Integer = 15

	''' <summary>0 closed, 1 open (ObjectStateEnum).</summary>
	Public ReadOnly Property State As Integer
		Get
			Return If(_odbc Is Nothing, 0, 1)
		End Get
	End Property

	Public ReadOnly Property Provider As String
		Get
			Return _provider
		End Get
	End Property

	Public ReadOnly Property Version As String
		Get
			Return GetType(Connection).Assembly.GetName().Version.ToString(2)
		End Get
	End Property

	''' <summary>Raises when it fails, as ADO does, so State is 1 after it and the library never
	''' reaches Errors.</summary>
	Public Sub Open(ConnectionString As String, Optional UserID As String = "",
	 Optional Password As String = "", Optional Options As Integer = -1)
		Dim oleDb = ConnectionString.IndexOf("Provider=", StringComparison.OrdinalIgnoreCase) >= 0
		Dim given As New DbConnectionStringBuilder(Not oleDb) With {.ConnectionString = ConnectionString}
		Dim odbc As New DbConnectionStringBuilder(True)
		If oleDb Then
			' Jet and ACE are Access's engines: their file opens through the Access driver name.
			_provider = CStr(given("Provider"))
			odbc("Driver") = "{Microsoft Access Driver (*.mdb, *.accdb)}"
		Else
			_provider = "MSDASQL"
			odbc.ConnectionString = ConnectionString
			odbc.Remove("DBQ")
		End If
		Dim file = Value(given, "Data Source", "DBQ", "Database")
		Dim excel = (Value(given, "Driver") & Value(given, "Extended Properties")).Contains("Excel")
		odbc("Database") = If(excel, ":memory:", file)
		' An Access file must exist, as with ADO: the driver then refuses to create it.
		If Value(odbc, "Driver").Contains("Access") Then odbc("NoCreat") = "1"
		If UserID <> "" Then odbc("UID") = UserID
		If Password <> "" Then odbc("PWD") = Password
		Dim connection As New OdbcConnection(odbc.ConnectionString) With {.ConnectionTimeout = ConnectionTimeout}
		Try
			connection.Open()
			_odbc = connection
			If excel Then ReadWorkbook(file)
		Catch
			connection.Dispose()
			_odbc = Nothing
			Throw
		End Try
	End Sub

	Private Shared Function Value(keys As DbConnectionStringBuilder, ParamArray names() As String) As String
		For Each name In names
			If keys.ContainsKey(name) Then Return CStr(keys(name))
		Next
		Return ""
	End Function

	''' <summary>Each sheet's used range becomes table [name$]: first row the column names, then
	''' its rows. A column whose cells are all numbers, dates or true/false takes that type.</summary>
	Private Sub ReadWorkbook(file As String)
		Using book As New XLWorkbook(file)
			For Each sheet In book.Worksheets
				Dim used = sheet.RangeUsed()
				If used Is Nothing Then Continue For
				Dim table = "[" & sheet.Name & "$]"
				Dim columns As New List(Of String)
				Dim types As New List(Of String)
				For c = 1 To used.ColumnCount()
					Dim column = c
					Dim kinds = Enumerable.Range(2, used.RowCount() - 1).Select(Function(r) used.Cell(r, column)).Where(Function(x) Not x.IsEmpty()).Select(Function(x) x.Value.GetType()).Distinct().ToList()
					Dim name = used.Cell(1, c).GetString()
					columns.Add("[" & If(name = "", "F" & c, name) & "]")
					types.Add(If(kinds.Count <> 1, "TEXT", If(kinds(0) Is GetType(Double), "DOUBLE",
					 If(kinds(0) Is GetType(Date), "DATETIME", If(kinds(0) Is GetType(Boolean), "BIT", "TEXT")))))
				Next
				Command("CREATE TABLE " & table & " (" & String.Join(", ", columns.Select(Function(n, i) n & " " & types(i))) & ")").ExecuteNonQuery()
				Dim insert = "INSERT INTO " & table & " VALUES (" & String.Join(", ", columns.Select(Function(n) "?")) & ")"
				For r = 2 To used.RowCount()
					Dim row = used.Row(r)
					Command(insert, Enumerable.Range(1, columns.Count).Select(Function(c) If(row.Cell(c).IsEmpty(), DBNull.Value,
					 If(types(c - 1) = "TEXT", row.Cell(c).GetString(), row.Cell(c).Value))).ToArray()).ExecuteNonQuery()
				Next
			Next
		End Using
	End Sub

	Private ReadOnly Property Opened As OdbcConnection
		Get
			If _odbc Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
			Return _odbc
		End Get
	End Property

	''' <summary>A command on this connection, in its transaction, with one parameter per value.</summary>
	Friend Function Command(sql As String, ParamArray values() As Object) As OdbcCommand
		Dim cmd As New OdbcCommand(sql, Opened, _transaction)
		For Each v In values
			cmd.Parameters.AddWithValue("?", v)
		Next
		Return cmd
	End Function

	''' <summary>The library only asks whether a Recordset came back: the rows of a query are not read.</summary>
	Public Function Execute(CommandText As String, ByRef RecordsAffected As Object, Options As Integer) As Recordset
		RecordsAffected = Command(CommandText).ExecuteNonQuery()
		Return New Recordset()
	End Function

	''' <summary>ODBC has no nested transactions: the level is always 1.</summary>
	Public Function BeginTrans() As Integer
		_transaction = Opened.BeginTransaction()
		Return 1
	End Function

	Public Sub CommitTrans()
		_transaction.Commit()
		_transaction = Nothing
	End Sub

	Public Sub RollbackTrans()
		_transaction.Rollback()
		_transaction = Nothing
	End Sub

	Public Sub Close()
		Opened.Dispose()
		_odbc = Nothing
		_transaction = Nothing
	End Sub
End Class

End Namespace
