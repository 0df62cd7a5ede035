' Reads named strings from resources embedded in this assembly, returning caller-supplied fallback
' text when a name is blank or has no stored value.
Imports System.Resources

Public Class ResourceExternal

    ''' <summary>
    ''' The base name is this class's namespace followed by ".res".
    ''' </summary>
    Private Shared m_oRm As ResourceManager = _
            New ResourceManager(String.Concat(GetType(ResourceExternal).Namespace, ".res"), _
                                    GetType(ResourceExternal).Assembly)

    Friend Shared Function loadResString(ByVal name As String) As String
        Dim sRESULT As String
        sRESULT = loadResString(name, "")
        Return sRESULT
    End Function

    Friend Shared Function loadResString(ByVal name As String, ByVal defaultText As String) As String
        If name = "" Then
            Return defaultText
        End If

        Dim sRESULT As String
        sRESULT = m_oRm.GetString(name)
        ' VB compares Nothing as equal to "", so an unmatched name also yields defaultText.
        If sRESULT = "" Then
            sRESULT = defaultText
        End If
        Return sRESULT
    End Function

End Class
