Imports System.Xml

Public Class ProcStateTree1
    Inherits ESBasePage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A missing wiId yields an empty response body rather than an error, the same as a failed
        ' schedule fetch or unparsable schedule XML further down, so the client cannot tell these
        ' cases apart.
        Dim wiId As String = Request.QueryString("wiId")
        If wiId Is Nothing Then
            Response.Write("")
            Exit Sub
        End If
        Dim rProcInst1 As ESCore11.ESProcInst
        rProcInst1 = New ESCore11.ESProcInst

        Dim sSchedule As String = ""
        Dim sMsg As String
        rProcInst1.connect(thisConn.m_state)
        sMsg = ""
        ' getSchedule fills sSchedule with the schedule XML for the work item; on failure nothing
        ' is written back.
        If Not rProcInst1.getSchedule(wiId, sSchedule, sMsg, 1) Then
            Response.Write("")
            Exit Sub
        End If
        rProcInst1 = Nothing
        Dim xmlDoc As XmlDocument
        Dim oXmlElm As XmlElement
        xmlDoc = New XmlDocument
        Try
            xmlDoc.LoadXml(sSchedule)
        Catch ex As XmlException
            Response.Write("")
            Exit Sub
        End Try


        oXmlElm = xmlDoc.DocumentElement
        ' The root element of the schedule is converted to JSON by publicCls.Xml2Json, and that
        ' string is the whole response.
        Response.Write(publicCls.Xml2Json(oXmlElm))
    End Sub

End Class
