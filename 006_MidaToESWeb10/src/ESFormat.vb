Public Class ESFormat
    Dim m_hFormat As System.Collections.Hashtable
    Sub New(ByVal stsRoot As System.Xml.XmlElement)
        Dim ftps As System.Xml.XmlElement
        m_hFormat = New System.Collections.Hashtable
        m_hFormat.Clear()
        If (stsRoot Is Nothing = False) Then
            Dim fksAr() As String
            Dim j As Integer
            If (stsRoot.ChildNodes.Count = 0) Then
                Exit Sub
            End If
            ' Only element children are read; comment and text nodes are skipped.
            For Each ftps In stsRoot.SelectNodes("*")
                If (ftps.GetAttribute("flds") <> "") Then
                    fksAr = ftps.GetAttribute("flds").Split(","c)
                    For j = 0 To fksAr.Length - 1
                        ' A field listed twice, in one style or across styles, maps to the
                        ' last style listing it. Keys are not trimmed, so "a, b" stores " b".
                        m_hFormat(fksAr(j).ToString) = ftps
                    Next
                End If
            Next
        End If
    End Sub
    Sub getValByStyle(ByVal sFldId As String, ByRef sV As String, ByRef sTxt As String)

    End Sub
    Sub getValByStyle(ByVal tpRoot As System.Xml.XmlElement, ByVal sh As Integer, ByVal r As Long, ByVal c As Long, ByRef sV As String, ByRef sTxt As String)
    End Sub

End Class
