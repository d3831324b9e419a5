' Supplies the id column and primary-key fragments for CREATE TABLE text, switching to a log
' layout when the database name ends in log. The check ignores case, so "SuDataLOG" counts as a
' log database.
Imports MySql.Data.MySqlClient

#Region "수정 (2018-11-23)"
''' <summary>
''' 모든 테이블 생성/수정시 로그테이블에 대한 Querey text를 반환 
''' </summary>
Public Class CommonLog
    Private _isLog As Boolean
    Public Sub New(dbName As String)
        _isLog = Strings.Right(dbName, 3).ToLower = "log"
    End Sub

    Friend ReadOnly Property IsLog() As Boolean
        Get
            Return _isLog
        End Get
    End Property

    ''' <summary>
    ''' In log mode, log_id becomes the auto-increment key, and id is a plain column that several
    ''' log rows may share.
    ''' </summary>
    Friend Function GetIdQuery() As String
        If _isLog = True Then
            Return "log_id BIGINT NOT NULL AUTO_INCREMENT,
log_datetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
log_gubun VARCHAR(1) NOT NULL,
log_user VARCHAR(20) NOT NULL,
log_computer VARCHAR(30) NOT NULL,
id BIGINT NOT NULL, "
        Else
            Return "id BIGINT NOT NULL AUTO_INCREMENT, "
        End If
    End Function

    Friend Function GetPkQuery(Optional isLastKey As Boolean = False) As String
        Dim str As String
        If _isLog = True Then
            str = "PRIMARY KEY (`log_id`), "
        Else
            str = "PRIMARY KEY (`id`), "
        End If


        ' Trimming turns "PRIMARY KEY (`id`), " into "PRIMARY KEY (`id`)" for use as the last
        ' clause before the closing parenthesis.
        If isLastKey = True Then
            str = str.TrimEnd(" ,".ToCharArray)
        End If

        Return str
    End Function

End Class

#End Region
