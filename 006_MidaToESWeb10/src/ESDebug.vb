' Builds a debug log in a StringBuilder, stamping each appended text as "begin" or "end" with the
' current time to the millisecond; Clear starts a new buffer and Message returns all text
' collected since.
Imports System.Text
Public Class ESDebug
    Public msMsg As String
    Public m_sb As System.Text.StringBuilder
    Sub New()
        m_sb = New StringBuilder
    End Sub
    Sub Clear()
        m_sb = New StringBuilder
    End Sub
    Public Sub Append(ByVal s As String, Optional ByVal isEnd As Boolean = False, Optional ByVal NewLine As Boolean = True)

        Dim msTime As String
        m_sb.Append(s)
        ' Millisecond is padded to three digits, so 7 ms prints as "007".
        msTime = Now.ToString & ":" & Format(Now.Millisecond, "000")

        If (isEnd) Then
            m_sb.Append(" end at " & msTime)
        Else
            m_sb.Append(" begin at " & msTime)
        End If

        If (NewLine) Then
            m_sb.Append(vbCrLf)

        End If

    End Sub
    Public Function Message() As String
        Return m_sb.ToString
    End Function
End Class
