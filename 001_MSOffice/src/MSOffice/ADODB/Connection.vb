' Wraps a late-bound ADO Connection COM object so that callers can open Access, Excel, SQL Server
' and ODBC sources, run commands and manage transactions. The constructor creates the COM object,
' and every other member forwards to it. Each Open variant builds a connection string, calls the
' object's Open method, and then reads State. A nonzero State gives True and clears the text that
' Errors returns. Otherwise the object's Errors collection is rendered into that text. Mode must
' be set before OpenExcel, because it decides whether the sheet is opened read-only.
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Namespace MSOffice.ADODB
''' <summary>
''' 数据库操作类
''' </summary>
''' <remarks>
''' </remarks>
Public Class Connection

	<DllImport("odbccp32.dll", CharSet:=CharSet.Unicode, EntryPoint:="SQLGetInstalledDriversW", SetLastError:=True)> _
	Private Shared Function SQLGetInstalledDriversW( _
	   ByVal lpszBuf() As Char, ByVal cbufMax As UShort, _
	   ByRef pcbBufOut As UShort) As Boolean
	End Function

#Region "构造函数"
	''' <summary>
	''' 构造函数
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public Sub New()
		' The ProgID is resolved at run time. If ADO is not registered, CreateObject normally
		' throws before the Nothing check is reached.
		_Connection = CreateObject("ADODB.Connection")
		If _Connection Is Nothing Then
			Throw New System.Exception("数据库驱动初始化失败！")
		End If
	End Sub
#End Region

#Region "变量"
	''' <summary>
	''' Every member reaches this object through late binding, so a misspelled member is only
	''' detected when it is called.
	''' </summary>
	Private _Connection As Object
	''' <summary>
	''' This holds the text exposed by Errors. The Open methods overwrite it, but Close, Execute and
	''' the transaction calls leave it unchanged.
	''' </summary>
	Private _Errors As String
#End Region

#Region "枚举"
	''' <summary>
	''' These values are passed straight to the ADO Mode property. ShareExclusive (12) is
	''' ShareDenyRead (4) plus ShareDenyWrite (8), and ReadWrite (3) is Read (1) plus Write (2).
	''' </summary>
	Public Enum ConnectMode
		Unknown = 0
		Read = 1    '读权限
		Write = 2   '写权限
		ReadWrite = 3   '读写权限
		ShareDenyRead = 4
		ShareDenyWrite = 8
		ShareExclusive = 12
		ShareDenyNone = 16
		Recursive = &H400000
	End Enum
#End Region

#Region "方法"

	''' <summary>
	''' 打开数据库
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Open(ByVal ConnectionString As String, Optional ByVal UserID As String = "", _
	 Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1) As Boolean
		_Connection.Open(ConnectionString, UserID, Password, Options)

		' ADO reports 0 for a closed connection, so any positive State counts as success.
		If 0 < _Connection.State Then
			_Errors = ""
			Return True
		Else
			_Errors = _Connection.Errors.ToString
			Return False
		End If
	End Function

	''' <summary>
	''' 打开access数据库
	''' </summary>
	''' <param name="filename"></param>
	''' <param name="Password"></param>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	Public Function OpenAccess(ByVal filename As String, Optional ByVal password As String = "") As Boolean
		' The extension check is case-sensitive. For example, "data.mdb" selects Jet 4.0, while
		' "DATA.MDB" or "data.accdb" falls through to ACE 12.0.
		If Path.GetExtension(filename) = ".mdb" Then
			_Connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=" & password & ";" & _
			 "Data Source=" & filename & ";" & _
			 "Persist Security Info=false")
		Else
			_Connection.Open("Provider=Microsoft.ACE.OLEDB.12.0;Jet OLEDB:Database Password=" & password & ";" & _
								 "Data Source=" & filename & ";" & _
								 "Persist Security Info=false")
		End If

		If 0 < _Connection.State Then
			_Errors = ""
			Return True
		Else
			_Errors = _Connection.Errors.ToString
			Return False
		End If
	End Function

	''' <summary>
	''' 通过odbc打开access库
	''' </summary>
	''' <param name="filename"></param>
	''' <param name="password"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function OpenAccessByOdbc(ByVal filename As String, Optional ByVal password As String = "") As Boolean
		' The password is passed as the separate Open argument and is not placed in the connection
		' string, and the user ID is always empty.
		_Connection.Open("Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & filename, _
			  "", password, -1)
		If 0 < _Connection.State Then
			_Errors = ""
			Return True
		Else
			_Errors = _Connection.Errors.ToString
			Return False
		End If
	End Function


	''' <summary>
	''' 打开excel数据库
	''' </summary>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	Public Function OpenExcel(ByVal Filename As String, Optional ByVal Password As String = "") As Boolean
		If Path.GetExtension(Filename) = ".xls" Then
			' Only Mode equal to Read (1) gives IMEX=1. ReadWrite (3), Unknown (0) and the share
			' modes all take the IMEX=0 branch. HDR=Yes makes the first sheet row the column
			' names.
			If Mode = ConnectMode.Read Then
				_Connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;" & _
						 "Extended Properties='Excel 8.0;HDR=Yes;IMEX=1';" & _
						 "Password=" & Password & ";" & _
						 "Data Source=" & Filename)
			Else
				_Connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;" & _
						 "Extended Properties='Excel 8.0;HDR=Yes;IMEX=0';" & _
						 "Password=" & Password & ";" & _
						 "Data Source=" & Filename)
			End If
		Else
			' Any extension other than exactly ".xls", for example ".xlsx" or ".xlsm", uses the
			' ACE provider with the Excel 12.0 Xml format.
			If Mode = ConnectMode.Read Then
				_Connection.Open("Provider=Microsoft.ACE.OLEDB.12.0;" & _
						 "Extended Properties='Excel 12.0 Xml;HDR=Yes;IMEX=1';" & _
						 "Password=" & Password & ";" & _
						 "Data Source=" & Filename)
			Else
				_Connection.Open("Provider=Microsoft.ACE.OLEDB.12.0;" & _
						 "Extended Properties='Excel 12.0 Xml;HDR=Yes;IMEX=0';" & _
						 "Password=" & Password & ";" & _
						 "Data Source=" & Filename)
			End If
		End If
		If 0 < _Connection.State Then
			_Errors = ""
			Return True
		Else
			_Errors = _Connection.Errors.ToString
			Return False
		End If
	End Function


	''' <summary>
	''' 通过odbc打开excel数据库
	''' </summary>
	''' <param name="Filename"></param>
	''' <param name="Password"></param>
	Public Function OpenExcelByOdbc(ByVal Filename As String, Optional ByVal Password As String = "") As Boolean
		' This uses one ODBC driver for all four Excel formats named in its description, so no
		' extension check is made here.
		_Connection.Open("Driver={Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)};DBQ=" & Filename, "", Password, -1)
		If 0 < _Connection.State Then
			_Errors = ""
			Return True
		Else
			_Errors = _Connection.Errors.ToString
			Return False
		End If
	End Function

	''' <summary>
	''' 打开sql数据库
	''' </summary>
	''' <param name="ServerID"></param>
	''' <param name="DatabaseID"></param>
	''' <param name="UserID"></param>
	''' <param name="Password"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function OpenSQLServer(ByVal ServerID As String, ByVal DatabaseID As String, _
		  ByVal UserID As String, ByVal Password As String) As Boolean
		' Server, database and credentials are joined directly into the ODBC string, so a value
		' that contains ';' would add further keywords.
		_Connection.Open("Driver=SQL Server;Server=" & ServerID & ";Database=" & DatabaseID & ";UID=" & UserID & ";PWD=" & Password & "")
		If 0 < _Connection.State Then
			_Errors = ""
			Return True
		Else
			' Unlike the other Open methods, this one converts the Errors collection with CStr
			' instead of ToString.
			_Errors = CStr(_Connection.Errors)
			Return False
		End If
	End Function

	''' <summary>
	''' 关闭数据库
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Close() As Boolean
		_Connection.Close()
		' This reports success by re-reading State, so True means ADO now reports the connection
		' closed.
		Return (_Connection.State = 0)
	End Function

	''' <summary>
	''' 返回结果
	''' </summary>
	''' <param name="CommandText"></param>
	''' <param name="RecordsAffected"></param>
	''' <param name="Options"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing,
		  Optional ByVal Options As Integer = -1) As Boolean
		' True means only that ADO returned a result object. The affected-row count is written
		' back through RecordsAffected by reference.
		Return _Connection.Execute(CommandText, RecordsAffected, Options) IsNot Nothing
	End Function
#End Region

#Region "属性"

	''' <summary>
	''' 数据库权限
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Mode() As ConnectMode
		Get
			' The raw ADO value is cast back to ConnectMode, which lets OpenExcel compare it with
			' ConnectMode.Read.
			Return CType(_Connection.Mode, ConnectMode)
		End Get
		Set(ByVal value As ConnectMode)
			_Connection.Mode = value
		End Set
	End Property

	''' <summary>
	''' 连接数据库最大秒数
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property ConnectionTimeout() As Integer
		Get
			Return _Connection.ConnectionTimeout
		End Get
		Set(ByVal value As Integer)
			_Connection.ConnectionTimeout = value
		End Set
	End Property

	Public Function BeginTrans() As Integer
		' The returned integer comes straight from ADO and is the nesting level of the new
		' transaction.
		Return _Connection.BeginTrans()
	End Function

	Public Sub CommitTrans()
		_Connection.CommitTrans()
	End Sub

	Public Sub RollbackTrans()
		_Connection.RollbackTrans()
	End Sub

	Public ReadOnly Property Errors() As String
		Get
			Return _Errors
		End Get
	End Property

	''' <summary>
	''' 是否已连接
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property IsConected() As Boolean
		Get
			' Any nonzero State counts as connected, which matches the test used by the Open
			' methods.
			Return _Connection.State <> 0
		End Get
	End Property

	''' <summary>
	''' 连接文本
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Provider() As String
		Get
			Return _Connection.Provider
		End Get
	End Property

	Public ReadOnly Property Version() As String
		Get
			Return _Connection.Version
		End Get
	End Property

	''' <summary>
	''' Other types in the assembly can read or swap the underlying COM object. Every member of this
	''' class then works on whatever object was assigned.
	''' </summary>
	Friend Property ConnectionObject() As Object
		Get
			Return Me._Connection
		End Get
		Set(ByVal value As Object)
			Me._Connection = value
		End Set
	End Property

	Public Sub Dispose()
		' The object is closed only if it is open, and then the reference is dropped. After this,
		' any member that touches _Connection has no object to call.
		If _Connection.State <> 0 Then _Connection.Close()
		_Connection = Nothing
	End Sub

	''' <summary>
	''' This walks HKLM\Software\ODBC\ODBCINST.INI\ODBC Drivers one level at a time. It returns the
	''' value names found there, or an empty list if any level is missing.
	''' </summary>
	Private Shared Function GetSystemDriverList() As List(Of String)
		Dim list As New List(Of String)
		' is probably 32 bit on a 64 bit OS
		Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software")
		If Not key Is Nothing Then
			key = key.OpenSubKey("ODBC")
			If Not key Is Nothing Then
				key = key.OpenSubKey("ODBCINST.INI")
				If Not key Is Nothing Then
					key = key.OpenSubKey("ODBC Drivers")
					If Not key Is Nothing Then
						For Each driver As String In key.GetValueNames()
							list.Add(driver)
						Next
					End If
					' When the ODBC Drivers key is absent, key is Nothing here, and the empty
					' Catch absorbs that along with any failure to close.
					Try
						key.Close()
					Catch
					End Try
				End If
			End If
		End If
		Return list
	End Function

	Private Shared Function GetOdbcDriverNames() As String()
		Dim drivers As String() = Nothing
		' The buffer holds 65535 chars, matching the cbufMax passed to SQLGetInstalledDriversW,
		' and the API writes null-separated driver names into it.
		Dim buffer(0 To 65534) As Char
		Dim length As UShort

		'calling SQLGetInstalledDriversW function
		If SQLGetInstalledDriversW(buffer, 65535, length) Then
			' This allocates length-1 chars and copies the same number. For example, if length is
			' 5, the first 4 buffer chars are kept, which drops the last char the call reported.
			Dim driverChars(0 To length - 2) As Char
			Array.Copy(buffer, driverChars, length - 1)
			'array size is determined by calling method SQLGetInstalledDrivers()

			drivers = (New String(driverChars)).Split(vbNullChar)
		End If
		' This returns Nothing when the API call fails, and otherwise the split pieces, which may
		' include empty strings.
		Return drivers
	End Function
#End Region

End Class
End Namespace
