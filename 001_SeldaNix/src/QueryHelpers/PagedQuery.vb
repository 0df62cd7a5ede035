' Builds and runs a paged query through IDBAccessor. CommitPagedQuery first runs a counting
' wrapper over the caller's statement. With that total it either runs the statement once, takes a
' limited first page, or takes the last page under a reversed sort. For a middle page it numbers
' rows into a work set with ExecSql and then selects from a start row. Sort items are carried
' between steps as placeholder tokens, which are swapped for real keywords only in the branch that
' finally uses them.
Imports System.Windows.Forms
Imports CoDBCommonLib
Imports A1mmtswOoWDla
Imports SeldaNix
Namespace QueryHelpers
Friend Class PagedQuery

    ''' <summary>
    ''' Ascending picks the first decoded suffix. Any other SortOrder, including None, picks the
    ''' second.
    ''' </summary>
    Friend Shared Function AppendSortOrder(ByVal strOrderItemName As String, ByVal oRder As Windows.Forms.SortOrder) As String
        AppendSortOrder = strOrderItemName
        If oRder = Windows.Forms.SortOrder.Ascending Then
            AppendSortOrder = AppendSortOrder & Protection.DecodeString("IABBAHMAYwA=")
        Else
            AppendSortOrder = AppendSortOrder & Protection.DecodeString("IABEAGUAcwBjAA==")
        End If
    End Function

    ' Begin of Format SQL Commit
    Friend Shared Function CommitPagedQuery(ByVal mSQLCommit As String, ByVal mPar As cESParams, ByVal mTopCount As Integer, ByVal cuTP As Integer, ByRef mRowCount As Integer, ByRef mDBAccessor As IDBAccessor) As IESRecordset

        Dim mSQL As String = ""
        Dim mTotalRecord As Integer
        Dim i As Integer
        Dim mLastPageShow As Integer
        Dim strOrderBy As String = ""
        Dim strXORDER As String = ""
        Dim strSQL As String
        Dim bDistinct As Boolean
        Dim bReverse As Boolean = False
        Dim mPar2 As cESParams
        mPar2 = mPar
        ' Zero disables paging: the statement runs unchanged and mTotalRecord stays 0, so
        ' mRowCount later comes from the returned recordset.
        If mTopCount = 0 Then
            mSQL = mSQLCommit
        Else
            ' The search runs on an upper-cased copy. A match at position 0 counts as no match
            ' because the test is i > 0.
            i = UCase(mSQLCommit).IndexOf(Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA="))
            If i > 0 Then
                strSQL = mSQLCommit.Substring(0, i)
                strOrderBy = mSQLCommit.Substring(i + Len(Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA=")))
            Else
                strSQL = mSQLCommit
            End If
            If strOrderBy <> "" Then ' Analyse strOrderBy
                Dim arrOrderItems() As String
                Dim arrOrderItem() As String
                ' Each item is rebuilt as its first word plus a placeholder token. The first token
                ' is used only when the item's upper-cased second word contains the decoded
                ' keyword. One-word items and items of three or more words get the default token.
                arrOrderItems = Split(strOrderBy, Protection.DecodeString("LAA="))
                strOrderBy = ""
                For i = 0 To UBound(arrOrderItems)
                    arrOrderItem = Split(Trim(arrOrderItems(i)), Protection.DecodeString("IAA="))
                    PubFunc.AppItemToList(arrOrderItem(0), strOrderBy, Protection.DecodeString("LAA="), False)
                    If UBound(arrOrderItem) = 1 Then
                        If UCase(arrOrderItem(1)).IndexOf(Protection.DecodeString("RABFAFMAQwA=")) > -1 Then
                            PubFunc.AppItemToList(Protection.DecodeString("PABEAGUAcwBjAD4A"), strOrderBy, Protection.DecodeString("IAA="), False)
                        Else
                            PubFunc.AppItemToList(Protection.DecodeString("PABBAHMAYwA+AA=="), strOrderBy, Protection.DecodeString("IAA="), False)
                        End If
                    Else
                        PubFunc.AppItemToList(Protection.DecodeString("PABBAHMAYwA+AA=="), strOrderBy, Protection.DecodeString("IAA="), False)
                    End If
                Next

            End If

            Dim strTop As String
            Dim strBottom As String
            ' strSQL must contain the decoded marker, because Substring(0, i) throws when IndexOf
            ' returns -1. strTop keeps everything before the marker and strBottom keeps the rest.
            i = UCase(strSQL).IndexOf(Protection.DecodeString("IABGAFIATwBNACAA"))
            strTop = strSQL.Substring(0, i)
            strBottom = strSQL.Substring(i)
            i = UCase(strTop).IndexOf(Protection.DecodeString("RABJAFMAVABJAE4AQwBUAA=="))
            ' bDistinct is set only for a match after position 0, and i keeps that position for
            ' the later cut of strTop.
            bDistinct = i > 0
            mSQL = Protection.DecodeString("UwBFAEwARQBDAFQAIABjAG8AdQBuAHQAKAAxACkAIABmAHIAbwBtACAAKAAgAA==") & strSQL & Protection.DecodeString("IAApACAAYQBzACAAXwBfAHQAdAA=")
            ' Runs the counting wrapper with the caller's parameters. Field (0, 0) is the total
            ' that all the page arithmetic below uses.
            Dim rsPage1 As IESRecordset = mDBAccessor.CommitQuery(mSQL, mPar2, "", False, False, True)
            mTotalRecord = rsPage1.fieldsInt(0, 0)
            ' When every row fits in one page, the original statement runs with real keywords
            ' restored. The cuTP assignment changes only the local copy, since cuTP is ByVal.
            If mTotalRecord <= mTopCount Then
                cuTP = 1 '1 page
                mSQL = strSQL
                If strOrderBy <> "" Then
                    strOrderBy = strOrderBy.Replace(Protection.DecodeString("PABBAHMAYwA+AA=="), Protection.DecodeString("IABBAHMAYwA="))
                    strOrderBy = strOrderBy.Replace(Protection.DecodeString("PABEAGUAcwBjAD4A"), Protection.DecodeString("IABEAGUAcwBjAA=="))

                    mSQL = mSQL & Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA=") & strOrderBy
                End If
            Else
                If bDistinct Then
                    ' Cuts the keyword plus a fixed run of characters (8 from the match, or 7 from
                    ' the start) and prepends a header holding a row-count placeholder, which each
                    ' branch below replaces.
                    strTop = strTop.Substring(i + 8)
                    strTop = Protection.DecodeString("UwBFAEwARQBDAFQAIABEAEkAUwBUAEkATgBDAFQAIAA8AHIAbwB3AE4AdQBtAD4AIAA=") & strTop
                Else
                    strTop = strTop.Substring(7)
                    strTop = Protection.DecodeString("UwBFAEwARQBDAFQAIAA8AHIAbwB3AE4AdQBtAD4AIAA=") & strTop
                End If
                ' Drops the first 6 characters of strBottom and restores the decoded marker in
                ' their place.
                strBottom = strBottom.Substring(6)
                strBottom = Protection.DecodeString("IABGAFIATwBNACAA") & strBottom
                mSQL = strTop & strBottom
                If cuTP = 1 Then
                    mSQL = mSQL.Replace(Protection.DecodeString("PAByAG8AdwBOAHUAbQA+AA=="), Protection.DecodeString("VABPAFAAIAA=") & CStr(mTopCount))
                    If strOrderBy <> "" Then
                        strOrderBy = strOrderBy.Replace(Protection.DecodeString("PABBAHMAYwA+AA=="), Protection.DecodeString("IABBAHMAYwA="))
                        strOrderBy = strOrderBy.Replace(Protection.DecodeString("PABEAGUAcwBjAD4A"), Protection.DecodeString("IABEAGUAcwBjAA=="))
                        mSQL = mSQL & Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA=") & strOrderBy
                    End If
                Else
                    ' The page count rounds up, so 45 rows with mTopCount 10 gives ceiling(4.5) =
                    ' 5. A requested page past the end is clamped to page 5.
                    Dim mTTP As Integer = CInt(System.Math.Ceiling(mTotalRecord / mTopCount))
                    Dim iStartPage As Integer

                    If cuTP > mTTP Then cuTP = mTTP

                    If strOrderBy <> "" Then
                        ' strXORDER swaps the two placeholders, so it orders every item the
                        ' opposite way from strOrderBy.
                        strXORDER = strOrderBy.Replace(Protection.DecodeString("PABBAHMAYwA+AA=="), Protection.DecodeString("IABEAGUAcwBjAA=="))
                        strXORDER = strXORDER.Replace(Protection.DecodeString("PABEAGUAcwBjAD4A"), Protection.DecodeString("IABBAHMAYwA="))

                        strOrderBy = strOrderBy.Replace(Protection.DecodeString("PABBAHMAYwA+AA=="), Protection.DecodeString("IABBAHMAYwA="))
                        strOrderBy = strOrderBy.Replace(Protection.DecodeString("PABEAGUAcwBjAD4A"), Protection.DecodeString("IABEAGUAcwBjAA=="))
                    End If


                    ' Only the sorted last page lands here. The limit is the leftover count, 45 −
                    ' 4 × 10 = 5, taken under strXORDER and then wrapped and ordered again by
                    ' strOrderBy. Without a sort order the last page goes to the general branch
                    ' instead.
                    If cuTP = mTTP And strOrderBy <> "" Then
                        mLastPageShow = mTotalRecord - (mTTP - 1) * mTopCount
                        mSQL = mSQL.Replace(Protection.DecodeString("PAByAG8AdwBOAHUAbQA+AA=="), Protection.DecodeString("VABPAFAAIAA=") & CStr(mLastPageShow))
                        If strXORDER <> "" Then mSQL = mSQL & Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA=") & strXORDER
                        mSQL = Protection.DecodeString("cwBlAGwAZQBjAHQAIAAqACAAZgByAG8AbQAgACgA") & mSQL & Protection.DecodeString("KQAgAGEA")
                        If strOrderBy <> "" Then mSQL = mSQL & Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA=") & strOrderBy
                    Else
                        ' For page 2 of 45 rows, iStartPage is 20 and the first 20 rows are taken
                        ' in normal order. Past the midpoint (page 4 > ceiling(5 / 2) = 3), the
                        ' count comes from the other end: 45 − 40 + 10 = 15 rows under strXORDER,
                        ' with bReverse set.
                        iStartPage = cuTP * mTopCount
                        If iStartPage > mTotalRecord Then iStartPage = mTotalRecord
                        If cuTP > System.Math.Ceiling(mTTP / 2) And strOrderBy <> "" Then
                            iStartPage = mTotalRecord - iStartPage + mTopCount
                            bReverse = True
                        End If

                        mSQL = mSQL.Replace(Protection.DecodeString("PAByAG8AdwBOAHUAbQA+AA=="), Protection.DecodeString("VABPAFAAIAA=") & CStr(iStartPage) & Protection.DecodeString("IAA="))
                        If strOrderBy <> "" Then mSQL = mSQL & Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIAA=") & CStr(IIf(bReverse, strXORDER, strOrderBy))


                        mSQL = Protection.DecodeString("cwBlAGwAZQBjAHQAIABpAGQAZQBuAHQAaQB0AHkAKABpAG4AdAAsADEALAAxACkAIABhAHMAIABfAHIAbwB3AE4AdQBtACwAYQAuACoAIABpAG4AdABvACAAIwBRAHIAeQAgAGYAcgBvAG0AIAAoAA==") & mSQL & Protection.DecodeString("KQAgAGEA")

                        ' The numbered rows are written by this ExecSql call. The parameters are
                        ' then replaced with a fresh set because the follow-up statement uses none
                        ' of the caller's.
                        mDBAccessor.ExecSql(mSQL, mPar2, "", True, 1)
                        mPar2 = New cESParamsClass

                        ' Turns the row limit into the first row number to keep. Page 2 gives 20 −
                        ' 10 + 1 = 11, and reversed page 4 gives 15 − 10 + 1 = 6. An unreversed
                        ' limit that reached the total becomes (mTTP − 1) × mTopCount + 1.
                        If Not bReverse And iStartPage = mTotalRecord Then
                            iStartPage = (mTTP - 1) * mTopCount + 1
                        Else
                            iStartPage = iStartPage - mTopCount + 1
                        End If

                        mSQL = Protection.DecodeString("cwBlAGwAZQBjAHQAIAAqACAAZgByAG8AbQAgACMAUQByAHkAIAB3AGgAZQByAGUAIABfAHIAbwB3AE4AdQBtACAAPgA9ACAA") & CStr(iStartPage)
                        If bReverse Then
                            mSQL = mSQL & Protection.DecodeString("IABPAFIARABFAFIAIABCAFkAIABfAHIAbwB3AE4AdQBtACAARABlAHMAYwA=")
                        End If
                    End If
                End If
            End If  'End mTotal Record 
        End If  'End mTopCount <> 0 

        Dim rsPage As IESRecordset = mDBAccessor.CommitQuery(mSQL, mPar2, "", False, True, False)

        ' mRowCount is the counted total when paging ran and found rows. Otherwise it is the row
        ' count of the recordset returned.
        If mTotalRecord = 0 Then mRowCount = rsPage.rowCount Else mRowCount = mTotalRecord
        Return rsPage

    End Function
    ' End of Format SQL Commit
End Class
End Namespace
