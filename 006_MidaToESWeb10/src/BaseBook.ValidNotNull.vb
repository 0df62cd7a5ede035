' Checks, clears and loads case data held both in database tables keyed by thisBook.kk and in the
' in-memory grid moArrV, which is indexed by zero-based sheet, then row, then column, down to a
' per-cell Hashtable. ValidNotNull_n_ turns empty database values into error entries placed at
' sheet cells. Rule_clearFlds works out each field's target range and passes it to ClearRngVal,
' which empties grid cells through ProcOneCell_ and removes picture or link rows. Rule_clearDD
' deletes dropdown links and then their orphaned parent rows, and showData_1_ copies one stored
' record into the grid.
Option Strict Off
Option Explicit On

Imports ESCommon

Partial Public Class BaseBook
	

	''' <summary>
	''' Returns True only when no row has an empty value; otherwise the result stays False, pp
	''' receives the field's prompt and one error Hashtable per empty row is appended to errSpec.
	''' </summary>
	Private Function ValidNotNull_n_(ByRef t As xlTable, ByRef fld As xlField, ByRef pp As String, ByRef errSpec As System.Collections.ArrayList) As Boolean

		Dim a(0) As ESCommon.CESType_dbCol
		Dim rs1 As ESCommon.IRecordset
		Dim s As String
		Dim d As System.Collections.Hashtable

		' A value counts as empty when it is NULL, an empty string or a single tab character;
		' record-style tables also select cn because their empties are located by both row and
		' column.
		If t.Style <> ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Record Then
			s = "select rn from " & t.LocalName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and "
			s = s & " (@fld is null or @fld='' or @fld='" & vbTab & "') order by rn "
		Else
			s = "select rn,cn from " & t.LocalName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and "
			s = s & " (@fld is null or @fld='' or @fld='" & vbTab & "') order by rn,cn "
		End If
		' The field's column name is substituted into every @fld placeholder.
		s = Replace(s, "@fld", fld.LocalName)
		rs1 = m_oDba.ExecQuery(s, a)
		If rs1.RowCount = 0 Then
			ValidNotNull_n_ = True
			Exit Function
		End If
		pp = fld.notNullPrompt
		Dim tabIdx As Integer = t.SheetId - 1
		Dim r As Integer = fld.rng.r1
		Dim c As Integer = fld.rng.c1
		Dim r1 As Integer
		Dim c1 As Integer
		Do While Not rs1.EOF
			' rn and cn are 1-based, so subtracting 1 gives an offset from the field's top-left
			' cell, e.g. rng.r1=5 and rn=3 give r=7.
			r1 = rs1.Fields(0) - 1
			If t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Record Then
				c1 = rs1.Fields(1) - 1
			End If
			' Row-style tables move down, InRow tables move across, and other styles use both
			' offsets; outside record style c1 stays 0, so only the row moves.
			If t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Tr Then
				r = fld.rng.r1 + r1
			ElseIf t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_InRow Then
				c = fld.rng.c1 + r1
			Else
				r = fld.rng.r1 + r1
				c = fld.rng.c1 + c1
			End If
			d = New System.Collections.Hashtable
			d.Add("t", tabIdx)
			d.Add("r", r)
			d.Add("c", c)
			' The entry uses t as the zero-based sheet index and carries the prompt when one
			' exists, or the field name otherwise.
			d.Add("err", "*")
			If pp <> "" Then
				d.Add("pp", pp)
			Else
				d.Add("f", fld.FldName)
			End If
			errSpec.Add(d)
			rs1.moveNext()
		Loop

	End Function
	''' <summary>
	''' Number maps to Float and DateTime to DateTime; every other base type, including any unlisted
	''' one, maps to StyleText.
	''' </summary>
	Private Function dbType_(ByVal bt As ESCommon.CESEnum_BaseType) As ESCommon.CESEnum_DataType

		If bt = ESCommon.CESEnum_BaseType.Number Then
			dbType_ = ESCommon.CESEnum_DataType.Float
		ElseIf bt = ESCommon.CESEnum_BaseType.DateTime Then 
			dbType_ = ESCommon.CESEnum_DataType.DateTime
		ElseIf bt = ESCommon.CESEnum_BaseType.BOOL Then 
			dbType_ = ESCommon.CESEnum_DataType.StyleText
		ElseIf bt = ESCommon.CESEnum_BaseType.Json Then 
			dbType_ = ESCommon.CESEnum_DataType.StyleText
		ElseIf bt = ESCommon.CESEnum_BaseType.extLink Then 
			dbType_ = ESCommon.CESEnum_DataType.StyleText
		ElseIf bt = ESCommon.CESEnum_BaseType.Pic Then 
			dbType_ = ESCommon.CESEnum_DataType.StyleText
		Else
			dbType_ = ESCommon.CESEnum_DataType.StyleText
		End If
	End Function
	
	''' <summary>
	''' valChanged comes back True only when clearVal actually emptied at least one non-empty cell.
	''' </summary>
	Friend Sub ClearRngVal(ByRef f As xlField, ByRef xlRng As xlRng, Optional ByVal unlockRng As Boolean=False, Optional ByRef valChanged As Boolean=False,  Optional ByVal clearVal As boolean = True,  Optional ByVal clearDD As boolean = False)
		Dim arrRow As System.Collections.ArrayList
		Dim arrCol As System.Collections.ArrayList
		Dim linkInfoOfPic As String
		Dim iCol As Integer
		Dim iRow As Integer
		Dim hCell As System.Collections.Hashtable
		Dim oriVal As String
		Dim arr As String()
		Dim aRC As String()
		Dim i As Integer
		Dim tabIdx As Integer
		
		Dim t As ESCommon.CESEnum_BaseType
		t = f.BaseType
		valChanged = False
		
		linkInfoOfPic = ""
		tabIdx = xlRng.sheetIdx - 1
		arrRow = moArrV.Item(tabIdx)

		For iRow = xlRng.r1 To xlRng.r2
			arrCol = arrRow.Item(iRow)
			For iCol = xlRng.c1 To xlRng.c2
				hCell = arrCol.Item(iCol)

				' Cells holding an "mr" or "mc" key are left untouched.
				If Not hCell.ContainsKey("mr") And Not hCell.ContainsKey("mc") Then
					oriVal = hCell.Item("v")
					' Cells are also reprocessed when unlockRng or clearDD is requested, even if
					' empty or clearVal is False, in which case the original value is passed back
					' unchanged.
					If (clearVal AndAlso oriVal.ToString <> "") OrElse (unlockRng OrElse clearDD) Then
						If clearVal AndAlso oriVal.ToString <> "" Then
							valChanged = True
							If t = ESCommon.CESEnum_BaseType.Pic OrElse t = ESCommon.CESEnum_BaseType.extLink Then
								' Collects "value:row:col" entries, comma separated, so the
								' matching case_pic or case_link rows can be deleted after the
								' loop.
								PubWeb.f_appItemToList(oriVal & ":" & iRow & ":" & iCol, linkInfoOfPic, ",")

							End If
							oriVal = ""
							If hCell.Item("src") IsNot Nothing Then
								hCell.Item("src") = ""
							End If
						End If
						ProcOneCell_(hCell, oriVal, f, False, tabIdx, iRow, iCol, False, False, "", 0, unlockRng, clearDD)
					End If
				End If
			Next
		Next
		' Each collected entry is split back into name, row and column, and one delete is run per
		' entry against the table for the field's type.
		If t = ESCommon.CESEnum_BaseType.Pic OrElse t = ESCommon.CESEnum_BaseType.extLink Then
			If Len(linkInfoOfPic) > 0 Then
				Dim tableName As String = IIf(t = ESCommon.CESEnum_BaseType.Pic, "case_pic", "case_link")
				arr = Split(linkInfoOfPic, ",")
				With thisConn
					For i = 0 To UBound(arr)
						aRC = Split(arr(i), ":")
						.conn.Execute("delete from " & tableName & " where kk='" & Replace(thisBook.kk, "'", "''") & "' and name = '" & Replace(aRC(0), "'", "''") & "' and r = " & Val(aRC(1)) & " and c = " & Val(aRC(2)))
					Next
				End With
			End If
		End If

	End Sub
	
	''' <summary>
	''' clearFlds is a comma-separated list of field names; names already present in hFldCleared are
	''' skipped.
	''' </summary>
	Friend Sub Rule_clearFlds(ByRef hFldCleared As Scripting.Dictionary, ByRef t As xlTable, ByVal clearFlds As String, Optional ByVal fillOp As ESCore11.Enum_RuleFillOp=0, Optional ByVal hasMatchRng As Boolean=False, Optional ByRef rngLimit As xlRng=Nothing, Optional ByVal startRn As Integer=1, Optional ByVal rcFlag As ESCore11.CESEnum_TabStyle= ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Tr, Optional ByVal withDD As Boolean = False, Optional ByVal lockFlds As String = "")
		If Len(clearFlds) = 0 Then
			Exit Sub
		End If
		Dim arrFld As Object
		Dim i As Integer
		Dim fldName As String
		Dim fld As xlField
		Dim xlRng As xlRng = Nothing
		Dim hasCleared As Boolean
		Dim delDD As Boolean
		arrFld = Split(clearFlds, ",")
		' 1 只将基础值清空删除
		' 2 将其触发流程取消，并保留此阶段流程字段值
		If fillOp <> ESCore11.Enum_RuleFillOp.ESEnum_FillOp_recordNewValue AndAlso (fillOp <> ESCore11.Enum_RuleFillOp.ESEnum_FillOp_recordLast OrElse Not withDD) Then
			delDD = False
		Else
			delDD = True
		End If
		For i = 0 To UBound(arrFld)
			With hFldCleared
				fldName = arrFld(i)
				If .Exists(fldName) Then
					GoTo nextClear
				End If
			End With

			fld = t.item(fldName)

			' The range is cloned so that narrowing it below leaves the field's own rng unchanged.
			xlRng = fld.rng.clone
			If t.Style <> ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_no Then
				' With a match range, the field range is intersected with rngLimit along the axis
				' or axes the table style repeats on.
				If hasMatchRng Then
					If t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Tr Then
						xlRng.r1 = Math.Max(xlRng.r1, rngLimit.r1)
						xlRng.r2 = Math.Min(xlRng.r2, rngLimit.r2)
					ElseIf t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_InRow Then 
						xlRng.c1 = Math.Max(xlRng.c1, rngLimit.c1)
						xlRng.c2 = Math.Min(xlRng.c2, rngLimit.c2)
					ElseIf t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Record Then
						xlRng.r1 = Math.Max(xlRng.r1, rngLimit.r1)
						xlRng.r2 = Math.Min(xlRng.r2, rngLimit.r2)
						xlRng.c1 = Math.Max(xlRng.c1, rngLimit.c1)
						xlRng.c2 = Math.Min(xlRng.c2, rngLimit.c2)
					End If
				ElseIf startRn > 1 AndAlso (Not (fillOp = ESCore11.Enum_RuleFillOp.ESEnum_FillOp_recordLast) And Not (fillOp = ESCore11.Enum_RuleFillOp.ESEnum_FillOp_appendNew)) Then
					If t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Tr Or (t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Record And rcFlag = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Tr) Then
						xlRng.r1 = xlRng.r1 + startRn - 1
					ElseIf t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_InRow Or (t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Record And rcFlag = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_InRow) Then 
							xlRng.c1 = xlRng.c1 + startRn - 1
					End If
				End If
			End If
			' Editable fields (EditStyle >= 0) are also unlocked, and dropdown data is cleared
			' when withDD is set.
			ClearRngVal(fld, xlRng, fld.EditStyle >= 0, hasCleared, delDD, withDD)
			If hasCleared Then
				' The field's trigger rules are queued again only when values were really cleared
				' under delDD.
				If Len(fld.triggerRule) > 0 Then
					If delDD Then
						m_oRuleAgent.appendRules(fld.triggerRule,False)
					End If
				End If
			End If
			nextClear:
		Next
		If IsArray(arrFld) Then
			arrFld = Nothing
		End If
		 
	End Sub
	''' <summary>
	''' clearFlds is used as a single field name here, not a list.
	''' </summary>
	Friend Sub Rule_clearDD(ByRef t As xlTable, ByVal clearFlds As String, Optional ByVal hasMatchRng As Boolean=False, Optional ByRef rngLimit As xlRng=Nothing)
		If Len(clearFlds) = 0 Then
			Exit Sub
		End If
		Dim f As xlField
		Dim r1 As Integer
		Dim r2 As Integer
		Dim c1 As Integer
		Dim c2 As Integer
		Dim k As String
		f = t.item(clearFlds)
		' Bounds are made 1-based relative to the field's top-left cell, e.g. rng r1=5..20 with
		' limit 8..30 gives rn 4..16; without a match range they stay 0, so every row of the field
		' is deleted.
		If t.Style <> ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_no Then
			If hasMatchRng Then
				If t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Tr Then
					r1 = Math.Max(f.rng.r1, rngLimit.r1) - f.rng.r1 + 1
					r2 = Math.Min(f.rng.r2, rngLimit.r2) - f.rng.r1 + 1
				ElseIf t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_InRow Then 
					c1 = Math.Max(f.rng.c1, rngLimit.c1) - f.rng.c1 + 1
					c2 = Math.Min(f.rng.c2, rngLimit.c2) - f.rng.c1 + 1
				ElseIf t.Style = ESCore11.CESEnum_TabStyle.ESEnum_TabStyle_Record Then
					r1 = Math.Max(f.rng.r1, rngLimit.r1) - f.rng.r1 + 1
					r2 = Math.Min(f.rng.r2, rngLimit.r2) - f.rng.r1 + 1
					c1 = Math.Max(f.rng.c1, rngLimit.c1) - f.rng.c1 + 1
					c2 = Math.Min(f.rng.c2, rngLimit.c2) - f.rng.c1 + 1
				End If
			End If
		End If
		k = "delete from case_dd_rf where kk='" & Replace(thisBook.kk, "'", "''") & "' and rtfId=" & f.fldId
		If r1 > 0 Then
			k = k & " and (rn>=" & r1 & " and rn<=" & r2 & ")"
		End If
		If c1 > 0 Then
			k = k & " and (cn>=" & c1 & " and cn<=" & c2 & ")"
		End If
		thisConn.conn.Execute(k)
		' Cascade: case_dd rows left without any case_dd_rf reference are removed, then case_dd_v
		' rows whose case_dd parent is gone.
		If thisConn.conn.AffectedRows > 0 Then
			k = "delete from case_dd where kk='" & Replace(thisBook.kk, "'", "''") & "' and not exists (select * from case_dd_rf f where case_dd.kk=f.kk and case_dd.cboName=f.cboName) "
			thisConn.conn.Execute(k)
			If thisConn.conn.AffectedRows > 0 Then
				k = "delete from case_dd_v where kk='" & Replace(thisBook.kk, "'", "''") & "' and not exists (select * from case_dd d where d.kk=case_dd_v.kk and d.cboName=case_dd_v.cboName) "
				thisConn.conn.Execute(k)
			End If
		End If
	End Sub
	''' <summary>
	''' Reads only the current record of the kk-filtered table, using flds when given or the table's
	''' whole field list.
	''' </summary>
	Friend Sub showData_1_(ByVal t As xlTable, Optional ByVal CallOnOpenCase As Boolean = False, Optional ByVal flds As String = "", Optional ByVal formulaFlds As String = "", Optional ByVal lockFlds As String = "")
		Dim arrRow As ArrayList
		Dim a(1) As ESCommon.CESType_dbCol
		Dim rs As ESCommon.IRecordset
		Dim i As Integer
		Dim tabIdx As Integer
		Dim hCell As Hashtable
		Dim f As xlField
		Dim fld As String
		Dim v As Object
		Dim bEdit As Boolean
		Dim isFormula As Boolean
		
		DBPub.SetDbCol( a(1), thisBook.kk, "kk")
		rs = m_oDba.SelectTable("T" & t.tabId, IIf(Len(flds) > 0, flds, t.fldsList), a)
		If rs.EOF Then
			Exit Sub
		End If
		
		tabIdx = t.SheetId - 1
		arrRow = moArrV.Item(tabIdx)
		' Each returned column is matched by name to a table field and written to that field's
		' top-left cell; columns with no matching field are skipped.
		For i = 0 To rs.FieldCount - 1
			fld = rs.FieldName(i)
			f = t.item(fld)
			If f Is Nothing Then
				GoTo NextFld
			End If
			isFormula = inc.pubfunc.f_itemExists(fld, formulaFlds, ",")
			bEdit = False
			' The flag passed to ProcOneCell_ is True only for fields listed in lockFlds.
			If Len(lockFlds) > 0 Then
				bEdit = inc.pubfunc.f_itemExists(fld, lockFlds, ",")
			End If
            v = rs.Fields(i)
            hCell = arrRow.Item(f.rng.r1)(f.rng.c1)
			ProcOneCell_(hCell, v, f, CallOnOpenCase, tabIdx, f.rng.r1, f.rng.c1, bEdit, False, "", 0, False, False)
NextFld:
		Next
	End Sub
End Class
