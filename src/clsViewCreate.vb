' Creates MySQL views over a source table, chosen by the data directory and view name passed to
' the constructor. ViewCreate dispatches: under jinryo, only view names starting with view_js are
' built. In other directories, view_input_header and view_input_data are matched as whole names.
' Each builder first checks the supplied table list through ViewExists and stops if the view is
' listed. Otherwise it drops and recreates the view in a single batch.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.clsVarSetup
Imports ConvenientLib

Public Class clsViewCreate

    Dim WSREC As SuRec
    Dim _dT As DataTable
    Private ReadOnly myCon As MySqlConnection
    Private ReadOnly database, viewTable, selectTable As String
    Private ReadOnly dataDir As String
    Public Sub New(ByVal WSREC As SuRec, ByVal _dT As DataTable, ByVal myCon As MySqlConnection, ByVal database As String, ByVal viewTable As String, ByVal selectTable As String, ByVal dataDir As String)
        Me.WSREC = WSREC
        Me._dT = _dT
        Me.myCon = myCon
        Me.database = database
        Me.viewTable = viewTable
        Me.selectTable = selectTable
        Me.dataDir = dataDir
    End Sub

    Public Sub ViewCreate()

        ' LCase makes the directory match ignore case. The Return means the input header and data
        ' views are never built for jinryo.
        Select Case LCase(dataDir)
            Case "jinryo"
                'jinryo 에만 적용 
                If Strings.Left(viewTable?.ToLower, 7) = "view_js" Then
                    View_Js_Create()
                End If
                Return
        End Select

        Select Case viewTable
            Case "view_input_header"
                View_Input_header_Create()
            Case "view_input_data"
                View_Input_data_Create()
        End Select
    End Sub


    Private Function ViewExists() As Boolean
        Dim drs As DataRow()

        If _dT Is Nothing Then
            Return False
        End If

        ' A row whose database and table-name columns match the current database and view name
        ' means the view already exists. A missing list counts as not existing.
        drs = _dT.Select($"데이터베이스 = '{database}' AND 테이블명 = '{viewTable}'")

        If drs.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function


    Private Sub View_Input_header_Create()
        If ViewExists() Then Return

        Dim query As String
        ' DROP VIEW IF EXISTS before CREATE VIEW lets the batch succeed even when the view is in
        ' the database but absent from the list ViewExists read.
        query = $"
DROP VIEW IF EXISTS {viewTable}; 
CREATE VIEW {viewTable} AS 
	SELECT in_var1, in_var2, in_var3, in_var4, in_var5, in_var6, in_var7, in_var8, in_var9, in_var10, 
			 in_var11, in_var12, in_var13, in_var14, in_var15, in_var16, in_var17, in_var18, in_var19, in_var20,
			 in_var21, in_var22, in_var23, in_var24, in_var25, in_var26, in_var27, in_var28, in_var29, in_var30
	FROM {selectTable} 
	WHERE in_gubun = 'S'
	AND in_header = '1';"
        clsConnection.DB_EXECUTE(myCon, query, database)
    End Sub

    Private Sub View_Input_data_Create()
        If ViewExists() Then Return

        Dim query As String
        ' Keeps only rows that are S rows, are not headers, and have in_dc other than '1'. All
        ' columns of the source table are exposed.
        query = $"
DROP VIEW IF EXISTS {viewTable}; 
CREATE VIEW {viewTable} AS 
	SELECT *
	FROM {selectTable} 
	WHERE in_gubun = 'S'
	AND in_header = '0'
	AND in_dc <> '1' ;	 "
        clsConnection.DB_EXECUTE(myCon, query, database)

    End Sub

    Private Sub View_Js_Create()
        If ViewExists() Then Return

        Dim query As String
        query = $"
DROP VIEW IF EXISTS {viewTable}; 
CREATE VIEW {viewTable} AS 
	SELECT js_chart, js_ymd, js_weibgu, js_jinchal, js_dup, js_skcode, js_etc4
	FROM {selectTable};	 "
        clsConnection.DB_EXECUTE(myCon, query, database)

    End Sub
End Class
