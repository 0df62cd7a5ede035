' Builds and runs a paged query over an SQL string passed in as text. AppendSortOrder adds an ASC
' or DESC suffix. GetPagedRecordset splits the text at its first " FROM ", rebuilds the
' comma-separated table list as joins, runs a count query, and then picks a query shape from the
' count, the page size and the page number. All database work goes through the passed IDBAccessor:
' a count query via CommitQuery, a preparatory ExecSql in one branch, and a final CommitQuery
' whose recordset is returned, with the total going back through the ByRef intCount.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports CoDBCommonLib
Imports SeldaNix
Namespace QueryHelpers
  ''' <summary>
  ''' DM数据库访问类
  ''' </summary>
  Friend Class QueryPager
    ''' <summary>
    ''' 处理排序命令
    ''' </summary>
    ''' <param name="strSql">待处理的SQL命令</param>
    ''' <param name="order">排序方向</param>
    ''' <returns>返回处理后的命令</returns>
    Friend Shared Function AppendSortOrder(ByVal strSql As String, ByVal order As SortOrder) As String
      ' Any value of order other than Ascending, including None, yields DESC; the suffix has
      ' spaces on both sides so more text can follow it.
      Dim strRet As String

      strRet = strSql
      If order = SortOrder.Ascending Then
        '升序
        strRet &= " ASC "
      Else
        '降序
        strRet &= " DESC "
      End If

      Return strRet
    End Function



    ''' <summary>
    ''' 获取分页记录集
    ''' </summary>
    ''' <param name="strSql">查询命令</param>
    ''' <param name="objPm">查询参数</param>
    ''' <param name="intPageSize">页面大小，为0时不分页</param>
    ''' <param name="blnPageNumber">页码</param>
    ''' <param name="intCount">返回记录总数</param>
    ''' <param name="objCmm">数据库访问对象</param>
    Friend Shared Function GetPagedRecordset(ByVal strSql As String, ByVal objPm As cESParams, ByVal intPageSize As Integer, ByVal blnPageNumber As Integer, ByRef intCount As Integer, ByRef objCmm As IDBAccessor) As CoDBCommonLib.IESRecordset
      Dim objP As cESParams
      Dim blnNeedPriFd As Boolean
      Dim intC As Integer
      Dim objRt As IESRecordset
      Dim intStartRecord As Integer, intEndRecord As Integer
      Dim strPriFd As String
      Dim strBeginJoin As String, strCrossJoin As String
      Dim strJoin As String, strJoinfh As String
      Dim blNeedForward As Boolean

      strPriFd = ""
      strJoin = ""
      strJoinfh = ""
      objP = objPm


      ' A page size of 0 skips the count and runs the original text as is; intC then stays 0, so
      ' the returned total is taken from the recordset's rowCount.
      If intPageSize = 0 Then
        '如果输入的页面大小为0，则无须进行分页处理
        strPriFd = strSql
      Else
        Dim i As Integer, strMe As String
        ' Only the first " FROM " in an upper-cased copy counts, splitting the text into the part
        ' before it (strMe) and the table list after it (strJoin); because i > 0 is required, a
        ' missing FROM or one at position 0 leaves strJoin empty.
        i = UCase(strSql).IndexOf(" FROM ")
        If i > 0 Then
          strMe = strSql.Substring(0, i)
          strJoin = strSql.Substring(i + Len(" FROM "))
        Else
          strMe = strSql
        End If

        If strJoin <> "" Then
          Dim arrLeftJoinP() As String
          ' Each comma-separated entry is split on spaces and its first word is passed to
          ' PubFunc.AppItemToList, followed by " join " only when the entry has exactly two words
          ' and the second contains " JOIN ", otherwise by " left join ".
          arrLeftJoinP = Split(strJoin, ",")
          strJoin = ""
          For j As Integer = 0 To UBound(arrLeftJoinP)
            Dim arrLp() As String
            arrLp = Split(Trim(arrLeftJoinP(j)), " ")
            PubFunc.AppItemToList(arrLp(0), strJoin)
            If UBound(arrLp) = 1 Then
              If UCase(arrLp(1)).IndexOf(" JOIN ") > -1 Then
                PubFunc.AppItemToList(" join ", strJoin, "", False)
              Else
                PubFunc.AppItemToList(" left join ", strJoin, "", False)
              End If
            Else
              PubFunc.AppItemToList(" left join ", strJoin, "", False)
            End If
          Next

        End If


        i = UCase(strMe).IndexOf(" SELECT ")
        strBeginJoin = strMe.Substring(0, i)
        strCrossJoin = strMe.Substring(i)

        '判断是否有right join
        i = UCase(strBeginJoin).IndexOf(" RIGHT JOIN ")
        ' blnNeedPriFd records whether " RIGHT JOIN " appears past position 0 of the text before
        ' SELECT, and i keeps that position for the later cut of strBeginJoin.
        blnNeedPriFd = (i > 0)
        ' The count query is strMe followed by " select count(0) as a1 "; the first field of its
        ' first row is read as the total.
        strPriFd = "" & strMe & " select count(0) as a1 "

        '取本次查找到的记录总数
        objRt = objCmm.CommitQuery(strPriFd, objP, "", False, False, True)


        '取本次查找到的记录总数
        intC = objRt.fieldsInt(0, 0)

        ' When every row fits in one page, the query runs unpaged, with the original FROM part
        ' appended.
        If intC <= intPageSize Then
          '如果记录数不大于页面大小，则只有一页
          blnPageNumber = 1
          ' Setting the page number to 1 changes only the local copy, since it is passed ByVal;
          ' the query restarts from strMe, and the original FROM part is appended only when a
          ' table list was found.
          strPriFd = strMe
          If strJoin <> "" Then
            strJoin = strJoin.Replace(" left join tbHandleHis as lh on mc.acid=lh.aclistid", " left join (select HandleListID,HisContent,HandleTime from tbHandleHis) as lh on hl.ID=lh.HandleListID ")
            strJoin = strJoin.Replace(" left join tbHandleHis as tlh on lh.HandleListID=tlh.HandleListID and ", " and (tlh.")
            '拼接的时候加上原FROM部分
            strPriFd &= strSql.Substring(strMe.Length)
          End If
        Else
          ' Past one page, the prefix before SELECT is cut either after the RIGHT JOIN position or
          ' after its first seven characters, and the SELECT part loses its first six characters
          ' before the two are joined.
          If blnNeedPriFd Then
            strBeginJoin = strBeginJoin.Substring(i + 8)
            strBeginJoin = "" & strBeginJoin
          Else
            strBeginJoin = strBeginJoin.Substring(7)
            strBeginJoin = "" & strBeginJoin
          End If
          strCrossJoin = strCrossJoin.Substring(6)
          strCrossJoin = "" & strCrossJoin
          strPriFd = strBeginJoin & strCrossJoin

          If blnPageNumber = 1 Then
            '第一页
            strPriFd = strPriFd.Replace("", "" & intPageSize)
            If strJoin <> "" Then
              strJoin = strJoin.Replace("", "")
              strJoin = strJoin.Replace("", "")
              strPriFd &= "" & strJoin
            End If
          Else

            Dim intPageCount As Integer
            '获取总页面数
            intPageCount = Math.Ceiling(intC / intPageSize)
            '进行越界处理
            If blnPageNumber > intPageCount Then
              ' A page number past the end is clamped to the last page, e.g. page 5 of 3 becomes
              ' 3.
              blnPageNumber = intPageCount
            End If

            If strJoin <> "" Then
              strJoinfh = strJoin.Replace("", "")
              strJoinfh = strJoinfh.Replace("", "")
              strJoin = strJoin.Replace("", "")
              strJoin = strJoin.Replace("", "")
            End If

            If blnPageNumber = intPageCount And strJoin <> "" Then
              '构造最后一页的查询语句
              intEndRecord = intC - (intPageCount - 1) * intPageSize
              ' On the last page with joins, TOP takes only the leftover rows: 25 rows at 10 per
              ' page over 3 pages gives 25 - 2 * 10 = 5.
              strPriFd = strPriFd.Replace("select count(0) as a1 ", " select top " & intEndRecord)
              If strJoinfh <> "" Then
                strPriFd &= ", " & strJoinfh
              End If

              strPriFd = "select * from (" & strPriFd & ") as a"
              If strJoin <> "" Then
                strPriFd &= "" & strJoin
              End If

            Else
              ' Otherwise the end record is page times size, capped at the total: page 2 at size
              ' 10 gives 20, and 30 would be capped to 25 when there are 25 rows.
              intEndRecord = blnPageNumber * intPageSize
              '如果结束值大于总值，则获取余量
              If intEndRecord > intC Then
                intEndRecord = intC
              End If
              '构造SQL语句
              If blnPageNumber > Math.Ceiling(intPageCount / 2) And strJoin <> "" Then
                '如果页码大于总页数的一半且有关联表，则倒序处理
                intEndRecord = intC - intEndRecord + intPageSize
                ' Past the midpoint with joins, the window is counted from the other end: with 55
                ' rows, size 10 and page 4 of 6 (above half of 6 = 3), an end of 40 becomes 55 -
                ' 40 + 10 = 25.
                blNeedForward = True
              End If
              ' The count select text is swapped for a TOP clause of intEndRecord rows; in the
              ' reversed case strJoinfh is appended instead of strJoin.
              strPriFd = strPriFd.Replace("select count(0) as a1 ", " select top " & intEndRecord & " ")
              If strJoin <> "" Then
                strPriFd &= "" & CStr(IIf(blNeedForward, strJoinfh, strJoin))
              End If

              strPriFd = "select * from(" & strPriFd & _
                ") as a1 order by a1.itemId desc"

              ' The wrapped query runs through ExecSql with the caller's parameters, and only
              ' afterwards is objP replaced by an empty parameter set for the final query.
              objCmm.ExecSql(strPriFd, objP, "", True, 1)
              objP = New cESParams

              '重新计算起始位置
              If Not blNeedForward And intEndRecord = intC Then
                ' When reading forward and the window ends at the last row, the start is the first
                ' row of the last page, e.g. 3 pages of 10 gives 21; otherwise it is end - size +
                ' 1, e.g. 20 - 10 + 1 = 11.
                intStartRecord = (intPageCount - 1) * intPageSize + 1
              Else
                intStartRecord = intEndRecord - intPageSize + 1
              End If


              ' The final query text is a filter on a1.rk from intStartRecord, with " desc"
              ' appended in the reversed case.
              strPriFd = "where a1.rk >= " & intStartRecord
              If blNeedForward Then
                strPriFd &= " desc"
              End If
            End If

          End If

        End If


      End If

      '返回查询记录
      objRt = objCmm.CommitQuery(strPriFd, objP, "", False, True, False)

      '传回结果数
      If intC = 0 Then
        ' With no count taken (page size 0) or a count of 0, the returned total is the row count
        ' of the final recordset.
        intCount = objRt.rowCount
      Else
        intCount = intC
      End If

      ' The result is returned by assigning to the function name, so it is handed back at End
      ' Function.
      GetPagedRecordset = objRt

    End Function

  End Class
End Namespace
