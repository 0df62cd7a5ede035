Namespace StringTable
''' <summary>
''' The code's hidden-string table. Its text is not in the project and is not decoded here, so
''' every lookup fails.
''' </summary>
Friend NotInheritable Class Strings2
    Friend Shared Function GetString(index As Integer) As String
        Throw New NotSupportedException("hidden string " & index & " is not available")
    End Function
End Class
End Namespace

Namespace SeldaNix
Friend Module DbResource
    ''' <summary>
    ''' The hidden-string table under another name; fails as Strings2.GetString does.
    ''' </summary>
    Friend Function GetDbResourceLabel(index As Integer) As String
        Return StringTable.Strings2.GetString(index)
    End Function
End Module

''' <summary>
''' Message texts from res.resx. A key it lacks is returned as it stands.
''' </summary>
Public NotInheritable Class ResourceExternal
    Private Shared ReadOnly m_oRm As New Resources.ResourceManager("SeldaNix.res", GetType(ResourceExternal).Assembly)

    Public Shared Function GetText(key As String) As String
        Return If(m_oRm.GetString(key), key)
    End Function

    Public Shared Function GetResString(key As String) As String
        Return GetText(key)
    End Function

    Public Shared Function GetSectionText(section As String, key As String) As String
        Return GetText(section & "_" & key)
    End Function

    Public Shared Function GetLangString(section As String, key As String) As String
        Return GetSectionText(section, key)
    End Function

    ''' <summary>
    ''' Text the code keeps hidden; it is not decoded, so the hidden form is returned as given.
    ''' </summary>
    Public Shared Function JPt21CcP5c(hidden As String) As String
        Return hidden
    End Function

    Public Shared ReadOnly Property assigned0 As String
        Get
            Return GetText("assigned0")
        End Get
    End Property

    Public Shared ReadOnly Property db_connectfail As String
        Get
            Return GetText("db_connectfail")
        End Get
    End Property

    Public Shared ReadOnly Property RepeatVal As String
        Get
            Return GetText("RepeatVal")
        End Get
    End Property
End Class
End Namespace
