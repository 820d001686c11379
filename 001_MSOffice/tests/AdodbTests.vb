' The ADODB wrappers (MSOffice.ADODB), run against the ADO replacement in stubs/ADODB.
Public Class AdodbTests
	Implements IDisposable

	''' <summary>
	''' A shared constructor runs before the first instance, so the variable is set before any
	''' constructor opens a connection. From net48, the five ".." steps climb through the
	''' configuration folder, bin and tests to the folder that holds 001_MSOffice, and stubs/ADODB
	''' is resolved there.
	''' </summary>
	Shared Sub New()
		' unixODBC finds the driver names the library writes in stubs/ADODB/odbcinst.ini
		' (the tests run in 001_MSOffice/tests/bin/<configuration>/net48).
		Environment.SetEnvironmentVariable("ODBCSYSINI",
		 Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/ADODB")))
	End Sub

	''' <summary>
	''' One GUID prefix per test instance; every file a test creates (.db, .mdb, .xlsx, .xml, .adtg)
	''' starts with it, so Dispose can delete them all by pattern.
	''' </summary>
	Private ReadOnly _name As String = Path.Combine(Path.GetTempPath(), "adodb-" & Guid.NewGuid().ToString("N"))
	Private ReadOnly _file As String = _name & ".db"
	Private ReadOnly _db As New Connection()

	''' <summary>Every test starts on a new database with table Parts of four rows. The Access driver
	''' opens only an existing file; an empty file is an empty database.</summary>
	Public Sub New()
		IO.File.Create(_file).Dispose()
		_db.Open("Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & _file)
		' Inserts leave ID out; the tests rely on bolt, nut, gear and axle getting IDs 1 to 4 in
		' that order, e.g. OpenByID reads 1 first and the self-join yields nut,gear,axle.
		_db.Execute("CREATE TABLE Parts (ID INTEGER PRIMARY KEY, Name VARCHAR(20) NOT NULL, Qty INTEGER, Price REAL, Added DATE)")
		' Qty is 5, 2, 9, 1 and Price 0.5, 0.25, 7.5, 12 in this row order; the filters and finds
		' below are traced against these.
		_db.Execute("INSERT INTO Parts (Name, Qty, Price, Added) VALUES ('bolt', 5, 0.5, '2024-01-05'), ('nut', 2, 0.25, '2024-02-10'), " &
		 "('gear', 9, 7.5, '2024-03-15'), ('axle', 1, 12, '2024-04-20')")
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		If _db.IsConected Then _db.Close()
		For Each file In Directory.GetFiles(Path.GetTempPath(), Path.GetFileName(_name) & "*")
			IO.File.Delete(file)
		Next
	End Sub

	''' <summary>A new connection to the file, to read what was written there.</summary>
	Private Function Reopened() As Connection
		' A separate ODBC connection, so assertions see what reached the file rather than what _db
		' alone holds.
		Dim connection As New Connection()
		connection.OpenAccessByOdbc(_file)
		Return connection
	End Function

	Private Function Parts(Optional connection As Connection = Nothing) As Recordset
		Dim records As New Recordset With {.ActiveConnection = If(connection, _db)}
		records.OpenByOrder("Parts", "ID")
		Return records
	End Function

	''' <summary>
	''' Reads from the current row to the end, so rows already passed are skipped and the recordset
	''' is left at EOF.
	''' </summary>
	Private Function Names(records As Recordset) As String
		Dim list As New List(Of String)
		Do While Not records.EOF
			list.Add(records("Name"))
			records.MoveNext()
		Loop
		Return String.Join(",", list)
	End Function

	<Fact>
	Public Sub OpenAndCloseConnections()
		Assert.True(_db.IsConected)
		Assert.Equal("", _db.Errors)
		Assert.True(_db.Close())
		Assert.False(_db.IsConected)

		Dim byOdbc As New Connection()
		Assert.True(byOdbc.OpenAccessByOdbc(_file))
		Dim access As New Connection() With {.Mode = Connection.ConnectMode.ReadWrite}
		Assert.True(access.OpenAccess(_file))
		Assert.Equal(Connection.ConnectMode.ReadWrite, access.Mode)
		Assert.Equal("Microsoft.ACE.OLEDB.12.0", access.Provider)
		Dim server As New Connection()
		Assert.True(server.OpenSQLServer("localhost", _file, "sa", "secret"))
		For Each connection In {byOdbc, access, server}
			Assert.Equal(4, Parts(connection).RecordCount)
			Assert.True(connection.Close())
			connection.Dispose()
		Next

		' Unlike the constructor, nothing creates the .accdb first, so opening fails and must
		' leave no file behind.
		Assert.ThrowsAny(Of Exception)(Function() New Connection().OpenAccess(_name & ".accdb"))
		Assert.False(IO.File.Exists(_name & ".accdb"))
	End Sub

	<Fact>
	Public Sub OpenExcelReadsEachSheetAsTable()
		Dim book = _name & ".xlsx"
		Using workbook As New XLWorkbook()
			Dim sheet = workbook.AddWorksheet("Stock")
			sheet.Cell(1, 1).Value = "Name"
			sheet.Cell(1, 2).Value = "Qty"
			sheet.Cell(2, 1).Value = "bolt"
			sheet.Cell(2, 2).Value = 5
			sheet.Cell(3, 1).Value = "nut"
			sheet.Cell(3, 2).Value = 2
			sheet.Cell(4, 1).Value = "gear"
			sheet.Cell(4, 2).Value = 9
			workbook.SaveAs(book)
		End Using
		For Each byOdbc In {False, True}
			Dim excel As New Connection() With {.Mode = Connection.ConnectMode.Read}
			Assert.True(If(byOdbc, excel.OpenExcelByOdbc(book), excel.OpenExcel(book)))
			Dim records As New Recordset With {.ActiveConnection = excel}
			' Qty > 4 keeps bolt (5) and gear (9) and drops nut (2).
			Assert.True(records.OpenByWhere("[Stock$]", "Qty > 4"))
			Assert.Equal("bolt,gear", Names(records))
			Assert.True(excel.Close())
		Next
	End Sub

	<Fact>
	Public Sub ExecuteAndTransactions()
		Dim affected As Object = Nothing
		' Qty < 5 matches nut (2) and axle (1), so two rows change, to 12 and 11.
		Assert.True(_db.Execute("UPDATE Parts SET Qty = Qty + 10 WHERE Qty < 5", affected))
		Assert.Equal(2, affected)

		Assert.Equal(1, _db.BeginTrans())
		' After the update, Qty > 10 matches exactly nut and axle; the rollback restores them, the
		' commit below removes them for good.
		_db.Execute("DELETE FROM Parts WHERE Qty > 10")
		_db.RollbackTrans()
		Assert.Equal(4, Parts().RecordCount)
		_db.BeginTrans()
		_db.Execute("DELETE FROM Parts WHERE Qty > 10")
		_db.CommitTrans()
		Assert.Equal("bolt,gear", Names(Parts(Reopened())))
	End Sub

	<Fact>
	Public Sub ReadTableThroughRecordset()
		Dim records As New Recordset With {.ActiveConnection = _db}
		Assert.True(records.OpenByOrder("Parts", "Name"))
		Assert.True(records.BOF = False AndAlso records.IsOpen)
		Assert.Equal(1, records.State)
		Assert.Equal(4, records.RecordCount)
		Assert.Equal(5, records.ItemCount)
		Assert.Equal("axle", records(1))
		Assert.True(records.MoveNext())
		Assert.Equal(2, records.AbsolutePosition)
		Assert.Equal("bolt", records("Name"))
		Assert.Equal(0.5, records("Price"))
		Assert.Equal("Qty", records.ItemName(2))
		Assert.Equal(Recordset.DataType.adInteger, records.ItemType("Qty"))
		Assert.Equal(Recordset.DataType.adDouble, records.ItemType(3))
		Assert.Equal(Recordset.DataType.adVarChar, records.ItemType("Name"))
		' 20 comes from VARCHAR(20); the actual size of Name on the bolt row is its 4 characters.
		Assert.Equal(20, records.ItemDefinedSize("Name"))
		Assert.Equal(4, records.ItemActualSize(1))
		' adFldIsNullable (&H20): Name is NOT NULL, Qty is not.
		Assert.Equal(0, records.ItemAttributes("Name") And &H20)
		Assert.Equal(&H20, records.ItemAttributes(2) And &H20)
		Assert.True(records.MoveLast())
		Assert.Equal("nut", records("Name"))
		Assert.True(records.MovePrevious() AndAlso records.MoveFirst())
		Assert.Equal("axle", records("Name"))
		records.Close()
		Assert.False(records.IsOpen)
		Assert.Equal(0, records.State)

		' OpenSource takes a table name followed by any clause; Price > 1 leaves gear (7.5) and
		' axle (12).
		Assert.True(records.OpenSource("Parts WHERE Price > 1"))
		Assert.Equal("gear,axle", Names(records))
		Assert.True(records.EOF)
		Assert.True(records.OpenByWhere("Parts", "Qty BETWEEN 2 AND 5"))
		Assert.Equal("bolt,nut", Names(records))
		' A join and a compound SELECT read their rows without a rowid.
		Assert.True(records.Open("SELECT b.Name AS Name FROM Parts a JOIN Parts b ON b.ID = a.ID + 1 ORDER BY a.ID"))
		' Each a.ID is paired with the next ID, so b runs nut, gear, axle and bolt drops out.
		Assert.Equal("nut,gear,axle", Names(records))
		' Qty < 3 gives nut and axle, Qty > 8 gives gear; the union sorted by Name is
		' axle,gear,nut.
		Assert.True(records.Open("SELECT Name FROM Parts WHERE Qty < 3 UNION SELECT Name FROM Parts WHERE Qty > 8 ORDER BY Name"))
		Assert.Equal("axle,gear,nut", Names(records))
		records.Close()
		records.Dispose()
	End Sub

	<Fact>
	Public Sub EditRows()
		Dim records = Parts()
		' AddNew then Update inserts pin; the second Update on the same row only changes Qty to
		' 31, since pin appears once afterwards.
		records.AddNew()
		records("Name") = "pin"
		records("Qty") = 30
		Assert.True(records.Update())
		records("Qty") = 31
		Assert.True(records.Update())
		Assert.True(records.MoveFirst())
		Assert.True(records.Move(1))
		records("Qty") = 20
		records("Added") = #6/1/2025#
		Assert.True(records.Update())
		' From nut, two rows on is axle, which is deleted; MoveNext then reaches the added pin.
		Assert.True(records.Move(2))
		records.Delete()
		Assert.True(records.MoveNext())
		Assert.Equal("pin", records("Name"))
		' Of two identical rows in a table with no key, one goes.
		_db.Execute("CREATE TABLE Log (Msg TEXT)")
		_db.Execute("INSERT INTO Log VALUES ('start'), ('start')")
		Dim log As New Recordset With {.ActiveConnection = _db}
		' Delete acts on the current, first row, and the later count of 1 shows only one copy
		' went.
		Assert.True(log.OpenSource("Log"))
		log.Delete()

		records = Parts(Reopened())
		Assert.Equal("bolt,nut,gear,pin", Names(records))
		Assert.True(records.OpenByWhere("Parts", "Qty IN (20, 31)"))
		Assert.Equal("nut,pin", Names(records))
		Assert.True(records.MoveFirst())
		Assert.Equal(#6/1/2025#, records("Added"))
		Assert.False(records.ItemIsNothing("Price"))
		Assert.True(records.MoveNext())
		Assert.True(records.ItemIsNothing(3))
		log.ActiveConnection = Reopened()
		Assert.True(log.OpenSource("Log"))
		Assert.Equal(1, log.RecordCount)
	End Sub

	<Fact>
	Public Sub FindAndFilter()
		Dim records = Parts()
		' Find starts at the current, first row and goes forward: bolt 0.5 and nut 0.25 fail, gear
		' 7.5 matches.
		Assert.True(records.Find("Price > 1"))
		Assert.Equal("gear", records("Name"))
		' With -1 it searches backwards from gear; * is the wildcard in this LIKE, matching bolt
		' at position 1.
		Assert.True(records.Find("Name LIKE 'b*'", -1))
		Assert.Equal(1, records.AbsolutePosition)

		' Only bolt (5, 0.5) and nut (2, 0.25) pass both conditions; RecordCount counts filtered
		' rows, and an empty filter brings back all four.
		records.Filter = "Qty > 1 AND Price < 1"
		Assert.Equal("Qty > 1 AND Price < 1", records.Filter)
		Assert.Equal(2, records.RecordCount)
		Assert.Equal("bolt,nut", Names(records))
		records.Filter = ""
		Assert.Equal(4, records.RecordCount)
	End Sub

	<Fact>
	Public Sub SaveRecordset()
		Dim records = Parts()
		records.Filter = "Qty >= 5"
		records.SaveAsXML(_name & ".xml")
		records.SaveAsADTG(_name & ".adtg")

		Dim xml As New DataSet()
		xml.ReadXml(_name & ".xml")
		Assert.Equal({"bolt", "gear"}, xml.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Name"))))
		Using file = IO.File.OpenRead(_name & ".adtg")
			Dim binary = CType(New BinaryFormatter().Deserialize(file), DataTable)
			Assert.Equal({5, 9}, binary.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Qty"))))
		End Using
	End Sub

	<Fact>
	Public Sub OpenAccess_JetForMdbAceForOthers()
		' ACE for any other extension: OpenAndCloseConnections opens the .db file so.
		IO.File.Copy(_file, _name & ".mdb")
		Dim access As New Connection()
		Assert.True(access.OpenAccess(_name & ".mdb"))
		Assert.Equal("Microsoft.Jet.OLEDB.4.0", access.Provider)
		access.Close()
	End Sub

	<Fact>
	Public Sub Find_NotFoundEndsAtEofOrBof_FindNextPassesCurrentMatch()
		Dim records = Parts()
		' A failed forward search ends at EOF, a failed backward one at BOF.
		Assert.False(records.Find("Name = 'pin'"))
		Assert.True(records.EOF)
		Assert.True(records.MoveLast())
		Assert.False(records.Find("Name = 'pin'", -1))
		Assert.True(records.BOF)

		Assert.True(records.MoveFirst())
		' Find tests the current row too, so bolt (Qty 5) matches in place; FindNext steps past it
		' to nut, then gear, and axle (Qty 1) leaves it at EOF.
		Assert.True(records.Find("Qty > 1"))
		Assert.Equal("bolt", records("Name"))
		Assert.True(records.FindNext())
		Assert.Equal("nut", records("Name"))
		Assert.True(records.FindNext())
		Assert.Equal("gear", records("Name"))
		Assert.False(records.FindNext())
		Assert.True(records.EOF)
	End Sub

	<Fact>
	Public Sub Update_RefusedWriteGivesFalse()
		Dim records = Parts()
		records.AddNew()
		' Name is NOT NULL and stays unset, so Update returns False and no row is added.
		records("Qty") = 3
		Assert.False(records.Update())
		Assert.Equal(4, Parts().RecordCount)
	End Sub

	<Fact>
	Public Sub Move_PastTheEndGivesFalse()
		Dim records = Parts()
		' Move(10) on four rows still returns True and lands on EOF; only further moves return
		' False.
		Assert.True(records.Move(10))
		Assert.True(records.EOF)
		Assert.False(records.Move(1))
		Assert.False(records.MoveNext())
	End Sub

	<Fact>
	Public Sub OpenByID_GivesOnlyTheIdColumn()
		Dim records As New Recordset With {.ActiveConnection = _db}
		Assert.True(records.OpenByID("Parts"))
		Assert.Equal(1, records.ItemCount)
		Assert.Equal("ID", records.ItemName(0))
		Assert.Equal(1, records(0))
		Assert.ThrowsAny(Of Exception)(Function() records("Name"))
	End Sub
End Class
