' Stand-in for the maker's own VarSetup library, which can't be had: the settings record
' that clsConnection reads, with only the fields the code reads. The project's root
' namespace, pelnodexVarSetup, holds it.
Public Class clsVarSetup
    Public Structure SuRec
        ''' <summary>"4" adds the engine options to every CREATE TABLE.</summary>
        Public DBEtc As String
        ''' <summary>The database the views are built in.</summary>
        Public DBDir As String
        ''' <summary>"Y" fills the guardian table from snbaseinfo as well.</summary>
        Public Setup199 As String
    End Structure
End Class
