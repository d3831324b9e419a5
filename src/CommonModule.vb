''' <summary>
''' Reads one key from SuClient.ini in the given folder through the Win32 GetPrivateProfileString
''' call. When the key is missing, the caller gets the single-space default. The 80-character buffer
''' cuts off longer values.
''' </summary>
Module CommonModule

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder,
      ByVal nSize As Integer,
      ByVal lpFileName As String) As Integer

    Public Function ClientSetupRead(ByRef appPath As String, ByRef Section As String, ByRef ID As String) As String
        Dim retVal As String
        Dim strTemp As System.Text.StringBuilder
        strTemp = New System.Text.StringBuilder(80)

        Dim iniFile As String = appPath & "\" & "SuClient.ini"

        GetPrivateProfileString(Section, ID, " ", strTemp, 80, iniFile)
        retVal = strTemp.ToString()

        Return retVal
    End Function
End Module
