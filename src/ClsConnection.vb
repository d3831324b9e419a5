' Opens MySQL and SQL Server connections from a connector code, a host name or IP, and a port read
' from client setup, and answers schema questions about MySQL tables. Connection and Connect build
' a connection string and open the shared Connection2; host names are first resolved to an IPv4
' address. TablesSchema_SetDataTable loads column and index rows from INFORMATION_SCHEMA into the
' cached _dataTable. It must run before FieldExist, IndexExist, FieldTypeExist, KeyExist and
' isAutoIncrementField, which filter those cached rows by database, table and column or index
' name.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

<System.Runtime.InteropServices.ProgId("clsConnection_NET.clsConnection")> _
Partial Public Class clsConnection
    ''' <summary>
    ''' Shared MySQL connection that Connection (codes "2" and "4") and Connect (code "3") configure
    ''' and open.
    ''' </summary>
    Public Connection2 As New MySqlConnection
    Public WSREC As pelnodexVarSetup.clsVarSetup.SuRec

    ''' <summary>
    ''' ANSI entry point; loadPathSeek passes a space-filled String buffer, which the marshaller
    ''' copies back with the module path.
    ''' </summary>
    Private Declare Function GetModuleFileName Lib "kernel32" _
        Alias "GetModuleFileNameA" _
        (ByVal hModule As Integer, _
         ByVal lpFileName As String, _
         ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Holds the schema rows from every TablesSchema_SetDataTable call; it stays Nothing until the
    ''' first call, so the lookup functions need that call first.
    ''' </summary>
    Private _dataTable As DataTable
    Private _dbEngineService As New DBEngineService()


    ''' <summary>
    ''' True when the name ends in "log" in any letter case, for example "saleslog" or "SalesLOG".
    ''' </summary>
    Private Shared Function IsLog(ByVal database As String) As Boolean
        Return Right(database, 3)?.ToLower() = "log"
    End Function

    ''' <summary>
    ''' Returns the folder of the running executable, with its trailing backslash, or oldPath when
    ''' the lookup fails or the executable's file name starts with "VB". On Error Resume Next
    ''' swallows any failure along the way.
    ''' </summary>
    Private Function loadPathSeek(ByRef oldPath As String) As String
        On Error Resume Next


        Dim sHandle As String
        Dim sLen As String
        sHandle = Space(260)

        ' Handle 0 asks for the executable of the current process; a return of zero means failure
        ' and sends control to the oldPath branch.
        sLen = GetModuleFileName(0%, sHandle, Len(sHandle))
        If sLen Then
            ' The API writes a null-terminated path into the padded buffer, so everything from the
            ' first null character on is cut off.
            sHandle = Left(sHandle, InStr(sHandle, vbNullChar) - 1)
            Dim Temp$ = Dir(sHandle)
            If UCase(Left(Temp, 2)) = "VB" Then
                loadPathSeek = oldPath
            Else
                ' Removing the file-name length from the full path leaves the folder, e.g.
                ' "C:\app\run.exe" minus "run.exe" gives "C:\app\".
                loadPathSeek = Left(sHandle, Len(sHandle) - Len(Temp))
            End If
        Else
            loadPathSeek = oldPath
        End If

        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Resolves a host through DNS and returns its first IPv4 address as text. If the host has only
    ''' IPv6 addresses, the filtered list is empty and the index access throws.
    ''' </summary>
    Public Function ComputerIPSeek(ByRef eComputer As String) As String
        Dim myHost As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(eComputer)
        If IsNothing(myHost) = False Then
            ' Find the first IPv4 address. 
            myHost.AddressList = Array.FindAll(myHost.AddressList, Function(anIP As System.Net.IPAddress) anIP.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork)
        End If
        Return myHost.AddressList(0).ToString
    End Function

    ''' <summary>
    ''' Every parameter is ByRef, so the caller's UserDir, Port, dbID and dbPass are overwritten.
    ''' Code "1" returns True without connecting, "3" returns False, and "2" and "4" open
    ''' Connection2. Any other code returns False, and so does any error, through errexit.
    ''' </summary>
    Public Function Connection(ByRef Connector As String, ByRef UserDir As String, ByRef DbDir As String, Optional ByRef DataDir As String = "", Optional ByRef DBName As String = "", Optional ByRef tMode As Integer = 0, Optional ByRef Port As String = "", Optional ByRef dbID As String = "", Optional ByRef dbPass As String = "", Optional ByRef tappPath As String = "") As Boolean

        Dim Myconnect As String
        Dim testSw1 As Boolean
        Dim testSw2 As Boolean
        Dim testSw3 As Boolean
        Dim tempPath As String

        tempPath = tappPath

        On Error GoTo errexit
        Select Case Trim(Connector)
            Case "1"
                Return True
            Case "2"
                If Trim(tempPath) = "" Then
                    tempPath = System.Windows.Forms.Application.StartupPath()
                End If

                ' The port comes from client setup under keys "0002"/"106". A non-numeric value
                ' falls back to 3306; assigning the number to the String parameter stores "3306".
                Port = ClientSetupRead(tempPath, "0002", "106")
                If IsNumeric(Port) = False Then
                    Port = 3306
                End If
                If Trim(dbID) = "" Then
                    dbID = "root"
                End If
                '2010.07.01 root no read
                dbID = "csuser"

                dbPass = "<db-password>"

                If UCase(UserDir) <> "LOCALHOST" And IsNumeric(Replace(UserDir, ".", "")) = False Then
                    UserDir = DoGetHostAddresses(UserDir)
                End If

                Myconnect = "SERVER=" + UserDir + ";"
                Myconnect = Myconnect + "PORT=" + Port + ";"
                Myconnect = Myconnect + "UID=" + dbID + ";"
                Myconnect = Myconnect + "PWD=" + dbPass + ";"
                ' The database name is lower-cased before it goes into the connection string; code
                ' "4" sends no database at all.
                Myconnect = Myconnect + "DATABASE=" + LCase(DbDir) + ";"
                Connection2.ConnectionString = Myconnect
                Connection2.Open()
                Connection = True

            Case "4"
                If Trim(tempPath) = "" Then
                    tempPath = System.Windows.Forms.Application.StartupPath()
                End If

                Port = ClientSetupRead(tempPath, "0002", "106")
                If IsNumeric(Port) = False Then
                    ' Code "4" falls back to 3106 instead of 3306 when the setup value is not
                    ' numeric.
                    Port = 3106
                End If
                If Trim(dbID) = "" Then
                    dbID = "root"
                End If
                '2010.07.01 root no read
                dbID = "csuser"

                dbPass = "<db-password>"

                If UCase(UserDir) <> "LOCALHOST" And IsNumeric(Replace(UserDir, ".", "")) = False Then
                    UserDir = ComputerIPSeek(UserDir)
                End If
                Myconnect = "SERVER=" + UserDir + ";"
                Myconnect = Myconnect + "PORT=" + Port + ";"
                Myconnect = Myconnect + "UID=" + dbID + ";"
                Myconnect = Myconnect + "PWD=" + dbPass + ";"
                ' Lets statements sent on this connection use @variables.
                Myconnect = Myconnect + "ALLOW USER VARIABLES=TRUE;"

                Connection2.ConnectionString = Myconnect
                Connection2.Open()
                Connection = True
            Case "3"
                Return False
        End Select
        Exit Function
errexit:
        Connection = False

        ' Only code "3" has an action here, and code "3" returns before anything in the Try path
        ' can fail.
        Select Case Connector
            Case "1"
            Case "2"

            Case "3"
                Connection2 = Nothing

        End Select
    End Function

    Public Function DoGetHostAddresses(ByVal hostName As String) As String
        Dim myHost As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(hostName)
        If IsNothing(myHost) = False Then
            ' Find the first IPv4 address. 
            myHost.AddressList = Array.FindAll(myHost.AddressList, Function(anIP As System.Net.IPAddress) anIP.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork)
        End If
        Return myHost.AddressList(0).ToString
    End Function

    ''' <summary>
    ''' Copies the string one character at a time, dropping NUL characters and turning each single
    ''' quote into a backtick. StrSize 0 means the whole string and is written back to the caller.
    ''' For example, "O'Neil" plus a NUL becomes "O`Neil".
    ''' </summary>
    Private Function GetStr(ByRef Myung As String, Optional ByRef StrSize As Short = 0) As String

        Dim temp(1) As String
        Dim i As Short

        If StrSize = 0 Then
            StrSize = Len(Myung)
        End If
        ReDim temp(StrSize)
        GetStr = ""
        For i = 1 To StrSize
            temp(i) = Mid(Myung, i, 1)
            If Asc(temp(i)) = 0 Then
                temp(i) = ""
            ElseIf temp(i) = "'" Then
                temp(i) = "`"
            End If
            GetStr = GetStr + temp(i)
        Next i
    End Function

    ''' <summary>
    ''' Only code "3" does anything: it reads the port from setup in the executable's folder and
    ''' opens Connection2 with no database. Codes "1" and "2" do nothing, and errexit swallows every
    ''' error, so a failed open goes unreported.
    ''' </summary>
    Public Sub Connect(ByRef Connector As String, ByRef UserDir As String, ByRef DbDir As String, Optional ByRef DataDir As String = "", Optional ByRef DBName As String = "", Optional ByRef tMode As Short = 0)

        Dim Myconnect As String
        Dim PortStr As String
        Dim DbPath As String
        Dim ePath As String
        Dim tempServer As String
        Dim dbID As String
        Dim dbPass As String

        On Error GoTo errexit
        If Connector = "3" Then


            ' The application folder with a backslash is the fallback when the executable path
            ' cannot be used.
            ePath = loadPathSeek(My.Application.Info.DirectoryPath + "\")
            PortStr = ClientSetupRead(ePath, "0002", "106")
            If IsNumeric(PortStr) = False Then
                PortStr = 3306
            End If
            If Trim(dbID) = "" Then
                dbID = "root"
            End If

            dbID = "csuser"
            dbPass = "<db-password>"

            Myconnect = "SERVER=" & UserDir & ";USER ID=" & dbID & ";PASSWORD=" & dbPass & ";PORT=" & PortStr & ";"


            Connection2.ConnectionString = Myconnect
            Connection2.Open()

        ElseIf Connector = "2" Then

        ElseIf Connector = "1" Then


        End If

        Exit Sub
errexit:
        Select Case Connector
            Case "1"
            Case "2"
            Case "3"
        End Select
    End Sub

    ''' <summary>
    ''' Opens the caller's SqlConnection. There is no handler here, so a failure to open throws to
    ''' the caller, and True is returned only after a successful Open.
    ''' </summary>
    Public Function MSSQLConnection(ByRef MSSQLCon As SqlConnection, ByRef ServerIP As String, ByRef DBName As String, ByRef ID As String, ByRef PW As String) As Boolean
        Dim MSSQLStr As String
        MSSQLStr = "Data Source= " & ServerIP & ";" & "Initial Catalog=" & DBName & ";" & "User Id=" & ID & ";" & "Password=" & PW & ";"
        MSSQLCon.ConnectionString = MSSQLStr
        MSSQLCon.Open()
        Return True
    End Function

    ''' <summary>
    ''' Combines rows for each column (type and EXTRA, empty index name) with rows for each index
    ''' member from STATISTICS (empty type). The Korean aliases are the column names the lookup
    ''' functions filter on.
    ''' </summary>
    Friend Shared Function TablesSchema_Query(ByVal dbName As String, ByVal Tables As String()) As String
        TablesSchema_Query = " SELECT * FROM ( "
        TablesSchema_Query += " SELECT TABLE_SCHEMA 데이터베이스, TABLE_NAME 테이블명, COLUMN_NAME 필드명, COLUMN_TYPE 타입, '' 인덱스명, EXTRA AUTO "
        TablesSchema_Query += " FROM INFORMATION_SCHEMA.COLUMNS "
        TablesSchema_Query += " WHERE TABLE_SCHEMA = '" + MySqlHelper.EscapeString(dbName & "") + "' AND TABLE_NAME IN ('" & EscapeSqlList(Tables) & "') "
        TablesSchema_Query += " UNION ALL "
        TablesSchema_Query += " SELECT TABLE_SCHEMA 데이터베이스, TABLE_NAME 테이블명, COLUMN_NAME 필드명, '' 타입, IFNULL(INDEX_NAME, '') 인덱스명, '' AUTO "
        TablesSchema_Query += " FROM INFORMATION_SCHEMA.STATISTICS "
        TablesSchema_Query += " WHERE TABLE_SCHEMA = '" + MySqlHelper.EscapeString(dbName & "") + "' AND TABLE_NAME IN ('" & EscapeSqlList(Tables) & "')) SchemaInfo "
    End Function

    ''' <summary>
    ''' Escapes each name and joins with "','", so {"a","b"} gives a','b, which the enclosing IN
    ''' ('...') turns into IN ('a','b').
    ''' </summary>
    Private Shared Function EscapeSqlList(ByVal values As String()) As String
        If values Is Nothing Then
            Return Join(values, "','")
        End If
        Return Join(Array.ConvertAll(values, Function(value As String) MySqlHelper.EscapeString(value & "")), "','")
    End Function

    ''' <summary>
    ''' Each call adds the requested tables' schema rows to the cache, so later lookups see every
    ''' table loaded so far; it also passes the connection to the engine service.
    ''' </summary>
    Public Sub TablesSchema_SetDataTable(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal Database As String, ByVal Tables As String())
        Dim QueryStr As String = TablesSchema_Query(Database, Tables)
        Dim d As DataTable = DB_SELECT(myCon, QueryStr, "mysql")
        If _dataTable Is Nothing Then
            _dataTable = d
        Else
            _dataTable.Merge(d)
        End If

        _dbEngineService.SetIsInnoDb(myCon)
    End Sub

    ''' <summary>
    ''' Only the first table name is checked against the cache, and an empty array throws.
    ''' </summary>
    Public Function tableCached(ByVal Database As String, ByVal Tables As String()) As Boolean
        Return CacheM.Cached(Database, Tables(0))
    End Function

    Private Function FieldExist(ByVal Database As String, ByVal TableName As String, ByVal ColumnName As String) As Boolean

        Dim rows As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}' AND 필드명 = '{2}' ",
                                                         Database, TableName, ColumnName))
        ' Or 0 leaves the row count unchanged, and converting it to Boolean makes any count above
        ' zero True.
        FieldExist = rows.Length Or 0
    End Function

    Private Function IndexExist(ByVal Database As String, ByVal TableName As String, ByVal IndexName As String) As Boolean
        Dim rows As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}' AND  인덱스명 = '{2}' ",
                                         Database, TableName, IndexName))
        IndexExist = rows.Length Or 0
    End Function

    Private Function FieldTypeExist(ByVal Database As String, ByVal TableName As String, ByVal FieldName As String, ByVal TypeName As String) As Boolean

        Dim rows As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}' AND 필드명 = '{2}' AND 타입 = '{3}' ",
                                         Database, TableName, FieldName, TypeName))
        FieldTypeExist = rows.Length Or 0
    End Function

    ''' <summary>
    ''' Collects the column names recorded under the index and compares them, joined with commas and
    ''' upper-cased, to fieldNames in the given order. Index rows id,seq match ("ID","SEQ") but not
    ''' ("seq","id"). An index with no rows returns False.
    ''' </summary>
    Private Function KeyExist(ByVal database As String, ByVal tableName As String, ByVal keyName As String, ParamArray fieldNames() As String)

        Dim rows As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}' AND  인덱스명 = '{2}' ",
                                         database, tableName, keyName))

        Dim names As New List(Of String)
        For i = 0 To UBound(rows)
            names.Add(Trim(rows(i)("필드명") & "")) ' 이 방식이 더 정상 적임 COLUMN_NAME => 필드명 으로 변환됨)
        Next

        If names.Count > 0 Then
            KeyExist = UCase(Join(names.ToArray(), ",")) = UCase(Join(fieldNames, ","))
        Else
            Return False
        End If

    End Function

    Private Function PrimaryKeyExist(ByVal Database As String, ByVal TableName As String, ParamArray FieldNameArr() As String) As Boolean
        ' MySQL names every primary key index "PRIMARY"; the array is passed on as the ParamArray
        ' itself.
        Return KeyExist(Database, TableName, "PRIMARY", FieldNameArr)
    End Function

    Private Function isAutoIncrementField(ByVal Database As String, ByVal TableName As String, ByVal ColumnName As String) As Boolean
        Dim rows As DataRow() = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}' AND 필드명 = '{2}' AND AUTO = 'auto_increment' ",
                                 Database, TableName, ColumnName))
        isAutoIncrementField = rows.Length Or 0
    End Function


    ''' <summary>
    ''' Returns 0 when the schema call finds no columns for the table, 1 when a column name equals
    ''' the trimmed Field exactly, and 2 when the table has columns but none match.
    ''' </summary>
    Private Function FieldExist_ODBC(ByVal dbdir As String, ByVal myCon As Odbc.OdbcConnection, ByRef tblName As String, ByRef Field As String) As Short
        Dim myTbl As DataTable
        Dim myRow As DataRow
        Dim Restrictions() As String

        Restrictions = New String() {dbdir, Nothing, tblName, Nothing}
        myTbl = myCon.GetSchema("Columns", Restrictions)
        If myTbl.Rows.Count = 0 Then
            FieldExist_ODBC = 0
        Else
            For Each myRow In myTbl.Rows
                If myRow("Column_Name") = Trim(Field) Then
                    FieldExist_ODBC = 1
                    Exit Function
                End If
            Next myRow
            FieldExist_ODBC = 2
        End If
    End Function

    ''' <summary>
    ''' Uses the same 0/1/2 result as FieldExist_ODBC, but for index names, and does not restrict
    ''' the catalog.
    ''' </summary>
    Private Function IndexExist_ODBC(ByVal myCon As Odbc.OdbcConnection, ByRef tblName As String, ByRef Index As String) As Short

        Dim myTbl As DataTable
        Dim myRow As DataRow

        myTbl = myCon.GetSchema("Indexes", New String() {Nothing, Nothing, tblName, Nothing})

        If myTbl.Rows.Count = 0 Then
            IndexExist_ODBC = 0
        Else
            For Each myRow In myTbl.Rows
                If myRow("Index_Name") = Trim(Index) Then
                    IndexExist_ODBC = 1
                    Exit Function
                End If
            Next myRow

            IndexExist_ODBC = 2
        End If
    End Function

End Class
