' Collects timestamped debug lines in a string builder: each Append adds text plus a begin or end
' time marker, and Message returns everything since the last Clear.
Imports System.Web


Public Class ESDebug
    Public msMsg As String
    Public m_sb As New System.Text.StringBuilder

    Public Sub Clear()
        m_sb = New System.Text.StringBuilder
    End Sub
    Public Sub Append(ByVal s As String, Optional ByVal isEnd As Boolean = False, Optional ByVal NewLine As Boolean = True)
        m_sb.Append(s)
        ' Now is read twice, so the milliseconds can come from a slightly later instant than the
        ' seconds.
        Dim o As String = Now.ToString & ":" & Format$(Now.Millisecond, "000")
        If isEnd Then
            m_sb.Append(" end at " & o)
        Else
            m_sb.Append(" begin at " & o)
        End If
        If NewLine = True Then m_sb.Append(vbCrLf)
    End Sub
    Public Function Message() As String
        Return m_sb.ToString
    End Function
End Class
