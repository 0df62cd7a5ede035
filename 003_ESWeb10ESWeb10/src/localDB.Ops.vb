Imports ESCommon

Partial Public Class localDB
    ''' <summary>
    ''' The drop-down lists the rules made for case kk (case_dd_v): list name to its items, in
    ''' the order they were stored; the same shape as inc.mainfunc.getOpsHash gives.
    ''' </summary>
    Public Shared Function getOpsHash(ByVal conn As zenvoRia.cConnection, ByVal kk As String) As Hashtable
        Dim h As New Hashtable, pub As New DBPub, pa(1) As CESType_dbCol, rs As IRecordset
        pub.SetDbCol(pa(1), kk, "kk")
        rs = pub.CreateDBA_Local(conn).ExecQuery("select cboName,v from case_dd_v where kk=?", pa, "", 0, 0, False)
        While Not rs.EOF
            If Not h.ContainsKey(rs.Fields(0)) Then h.Add(rs.Fields(0), New ArrayList)
            h(rs.Fields(0)).Add(rs.Fields(1))
            rs.moveNext()
        End While
        Return h
    End Function
End Class
