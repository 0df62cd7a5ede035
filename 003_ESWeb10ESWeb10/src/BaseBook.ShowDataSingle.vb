' Loads one record's stored field values, chosen by the book's current kk, from a table's
' underlying data and writes each into its worksheet cell. A kk filter drives the query, the
' sheet's cell grid comes from moArrV, and each returned field the table defines goes to
' ProcOneCell_ with its formula and lock flags.
Option Strict Off
Option Explicit On

Imports System.Web


Partial Public Class BaseBook

#Region " Variables "
#End Region

#Region "3.4 从底层读数据 "

    ''' <summary>
    ''' 根据当前 kk 从底层表取出字段值，填入表格对应单元格。
    ''' </summary>
    ''' <param name="t"></param>
    ''' <param name="CallOnOpenCase"></param>
    ''' <param name="flds"></param>
    ''' <param name="formulaFlds"></param>
    ''' <param name="lockFlds"></param>
    Friend Sub showData_1_(ByVal t As xlTable, Optional ByVal CallOnOpenCase As Boolean = False, Optional ByVal flds As String = "", Optional ByVal formulaFlds As String = "", Optional ByVal lockFlds As String = "")
        Dim f As xlField
        Dim rds As ESCommon.IRecordset
        Dim value As Object
        Dim tbl As ArrayList
        Dim fName As String
        Dim i, shtId, fc As Integer
        Dim oCell As Hashtable
        Dim lock As Boolean
        Dim isFormula As Boolean
        Dim dbcols(1) As ESCommon.CESType_dbCol

        ' Only index 1 of dbcols is filled, giving the filter kk equal to thisBook.kk.
        Call DBPub.SetDbCol(dbcols(1), thisBook.kk, "kk", 1, False, "=", False, False)

        ' An empty flds falls back to the table's full field list.
        rds = m_oDba.SelectTable("T" & t.tabId, IIf(Len(flds) > 0, flds, t.fldsList), dbcols, Nothing, "", "", 0, 0, False)

        If rds.EOF() Then
            rds = Nothing
            Exit Sub
        End If
        ' For example, SheetId 1 maps to moArrV index 0.
        shtId = t.SheetId - 1       '图表定义从1开始
        tbl = DirectCast(moArrV.Item(shtId), ArrayList)
        For i = 0 To rds.FieldCount - 1

            fName = rds.FieldName(i)
            f = t(fName)
            If Not f Is Nothing Then        '是需要从底层取得的字段
                isFormula = inc.pubfunc.f_itemExists(fName, formulaFlds, ",")
                lock = False
                ' An empty lockFlds leaves every field unlocked.
                If Len(lockFlds) > 0 Then lock = inc.pubfunc.f_itemExists(fName, lockFlds, ",")
                value = rds.Fields(i, "")
                ' The cell is taken from the top-left row and column of the field's range.
                oCell = tbl.Item(f.rng.r1)(f.rng.c1)
                Call ProcOneCell_(oCell, CStr(value), f, CallOnOpenCase, shtId, f.rng.r1, f.rng.c1, lock, False, "", 0, False, False)
            End If
        Next
    End Sub

#End Region
End Class
