''' <summary>
''' Builds column and key fragments prefixed with frontNm. Field fragments end in a comma so
''' callers can append more.
''' </summary>
Public Class Logs
    Private ReadOnly frontNm As String
    Private ReadOnly isLog As Boolean

    Public Sub New(frontFieldName As String, isLog As Boolean)
        Me.frontNm = frontFieldName
        Me.isLog = isLog
    End Sub

    ''' <summary>
    ''' 로그 필드 text 반환
    ''' </summary>
    ''' <param name="addLogText">로그텍스트 포함 유무</param>
    ''' <returns></returns>
    Private Function GetLogFieldText(addLogText As Boolean, isAutoExists As Boolean) As String
        If isLog Then
            ' In log mode {frontNm}_logauto is the only AUTO_INCREMENT column, so
            ' {frontNm}_auto can repeat across log rows.
            Dim str As String = $"{frontNm}_logauto BIGINT NOT NULL AUTO_INCREMENT,
                {frontNm}_logdatetime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
                {frontNm}_loggubun VARCHAR(1) NOT NULL,
                {frontNm}_loguser VARCHAR(20) NOT NULL,
                {frontNm}_logcomputer VARCHAR(30) NOT NULL,
                {frontNm}_logsign VARCHAR(20) NOT NULL DEFAULT '', "

            If addLogText Then
                str &= $"
                {frontNm}_logtext TEXT NOT NULL DEFAULT '', "
            End If

            If isAutoExists Then
                str &= $"
                {frontNm}_auto BIGINT NOT NULL, "
            End If

            Return str
        Else
            ' Outside log mode _auto takes the AUTO_INCREMENT. Nothing is returned when it is
            ' not wanted, and it joins as an empty string.
            If isAutoExists Then
                Return $"{frontNm}_auto BIGINT NOT NULL AUTO_INCREMENT,"
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' 로그 필드 text 반환
    ''' </summary>
    ''' <param name="setLogText">로그텍스트 포함 유무</param>
    ''' <returns></returns>
    Private Function GetLogFieldText(setLogText As Boolean) As String
        Return GetLogFieldText(setLogText, True)
    End Function

    ''' <summary>
    ''' 로그 필드 text를 반환. Primary key 는 제외
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property NonAutoHeaderText As String
        Get
            ' Leaves out _auto entirely. Pair it with NonAutoPrimaryKeyText, which names
            ' _logauto and so fits only log mode.
            Return GetLogFieldText(addLogText:=True, isAutoExists:=False)
        End Get
    End Property

    ''' <summary>
    ''' Non-auto table 용 pk.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property NonAutoPrimaryKeyText As String
        Get
            Return $"PRIMARY KEY ({frontNm}_logauto)"
        End Get
    End Property

    ''' <summary>
    ''' 로그 필드 text를 반환. Primary key 는 제외
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GetField As String
        Get
            Return GetLogFieldText(setLogText:=True)
        End Get
    End Property

    ''' <summary>
    ''' Same as GetField without _logtext; _auto is always included.
    ''' </summary>
    Public ReadOnly Property GetField_NonText As String
        Get
            Return GetLogFieldText(False)
        End Get
    End Property

    ''' <summary>
    ''' GetLogFieldText 와 같이 끝에 콤마(,) 을 붙임
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GetPrimary As String
        Get
            Return GetPrimaryText(False)
        End Get
    End Property

    ''' <summary>
    ''' 맨 마지막 콤마(,) 제외
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GetPrimary_End As String
        Get
            Return GetPrimaryText(True)
        End Get
    End Property

    ''' <summary>
    ''' isEnd puts ")" instead of a comma, closing the CREATE TABLE column list. With frontNm
    ''' "bh" in log mode: "PRIMARY KEY (bh_logauto), INDEX bhautoindex(bh_auto),".
    ''' </summary>
    Private Function GetPrimaryText(isEnd As Boolean) As String
        Dim str As String
        Dim comma As String = If(isEnd, ")", ",")

        If isLog Then
            str = $"PRIMARY KEY ({frontNm}_logauto), INDEX {frontNm}autoindex({frontNm}_auto)" & comma
        Else
            str = $"PRIMARY KEY ({frontNm}_auto)" & comma
        End If

        Return str
    End Function
End Class
