' Deletes delNum columns starting at baseRC from sheet sh's cell grid, where each row holds cell
' hashtables: merge anchors carry colSpan and covered cells carry mc, their offset from the
' anchor. One pass shrinks merges that cross the block's left edge, and another rebuilds merges
' whose anchor lies inside the block. Columns are removed only afterwards, so both passes index
' the original layout.
Partial Public Class BaseBook


	Private Sub delColInArrV(ByVal sh As Integer, ByVal baseRC As Integer, ByVal delNum As Integer)
		
		Dim arrVR As ArrayList
		Dim arrV As ArrayList = moArrV(sh)
		Dim arrVRBase As ArrayList
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim Cols As Integer
		Dim Rows As Integer
		Dim shiftCols As Integer
		Dim objBase As Hashtable
		Dim objBaseRef As Hashtable
		Dim moSheetHash As Hashtable = moSheetInfo(sh)
		Dim minR1 As Integer
		Dim maxR2 As Integer
		' Without the stored merged-row bounds, minR1 stays 0 and both merge passes are skipped.
		If moSheetHash.ContainsKey("RngMergedMinR1") Then
			minR1 = moSheetHash("RngMergedMinR1")
			maxR2 = moSheetHash("RngMergedMaxR2")
		End If
		moSheetHash = Nothing
		Dim processedCell As String = ""
		Dim movedCell As String = ""
		If baseRC - 1 >= 0 Then
			If minR1 > 0 Then
				For i = minR1 To maxR2
					' processedCell is a comma list of rows already handled, so rows spanned by an
					' earlier anchor's rowSpan are not adjusted twice.
					If PubWeb.f_itemExists(CStr(i), processedCell, ",") Then
					Else
						arrVRBase = arrV(i)
						objBase = arrVRBase(baseRC - 1)
						If objBase.ContainsKey("colSpan") _
								OrElse objBase.ContainsKey("mc") Then
							If objBase.ContainsKey("colSpan") Then
								objBaseRef = objBase
							Else
								objBaseRef = arrVRBase(baseRC - 1 - objBase("mc"))
							End If

							Rows = PubWeb.getProp(objBaseRef, "rowSpan", 1) - 1
							For j = 0 To Rows
								If processedCell.Length > 0 Then
									processedCell = processedCell & ","
								End If
								processedCell = processedCell & (i + j).ToString
							Next
							Cols = objBaseRef("colSpan")
							' shiftCols counts merged columns right of the block. For example,
							' with an anchor colSpan 5 at column 2, baseRC 4 and delNum 2, column
							' 3 has mc 1, so shiftCols is 1 and Cols becomes 3. A negative value
							' means the merge ends inside the block.
							shiftCols = Cols - PubWeb.getProp(objBase, "mc", 0) - delNum - 1
							Cols = Cols - delNum - Math.Min(shiftCols, 0)
							If Cols > 1 Then
								objBaseRef("colSpan") = Cols
							Else
								objBaseRef.Remove("colSpan")
							End If
							' The second pass skips these rows, because their right-hand cells
							' already get mc lowered by delNum here.
							If shiftCols > 0 Then
								For j = 0 To Rows
									If movedCell.Length > 0 Then
										movedCell = movedCell & ","
									End If
									movedCell = movedCell & (i + j).ToString
								Next
								For j = 0 To Rows
									arrVR = arrV(i + j)
									For k = 0 To shiftCols - 1
										objBase = arrVR(baseRC + delNum + k)
										objBase("mc") = objBase("mc") - delNum
									Next
								Next
							End If
						End If
					End If
				Next
			End If
		End If
		' si hay que mover columnas, habrá que borrar el objeto
		' de la columna que queda.
		If arrV.Count > 0 AndAlso baseRC + delNum <= arrV(0).Count - 1 Then
			If minR1 > 0 Then
				For i = minR1 To maxR2
					If PubWeb.f_itemExists(CStr(i), movedCell, ",") Then
					Else
						arrVRBase = arrV(i)
						objBase = arrVRBase(baseRC + delNum)
						' The anchor lies inside the deleted block, so a clone with the surviving
						' span replaces this cell, and the cells to its right get mc renumbered
						' from 0.
						If objBase.ContainsKey("mc") Then
							objBaseRef = arrVRBase(baseRC + delNum - objBase("mc"))
							Rows = PubWeb.getProp(objBaseRef, "rowSpan", 1) - 1
							For j = 0 To Rows
								If movedCell.Length > 0 Then
									movedCell = movedCell & ","
								End If
								movedCell = movedCell & (i + j).ToString
							Next
							Cols = objBaseRef("colSpan")
							shiftCols = Cols - objBase("mc")
							Cols = Cols - objBase("mc")
							If Cols > 1 Then
								objBaseRef("colSpan") = Cols
							Else
								objBaseRef.Remove("colSpan")
							End If
							arrVRBase.Remove(objBase)
							objBase = PubWeb.CloneObject(objBaseRef, 1)
							PubWeb.appendProp(objBase, "v", "")
							PubWeb.appendProp(objBase, "txt", "")
							If objBase.ContainsKey("src") Then
								objBase.Remove("src")
							End If
							' insertamos el nuevo objeto a desplazar
							' a la izquierda
							arrVRBase.Insert(baseRC + delNum, objBase)
							For j = 0 To Rows
								arrVR = arrV(i + j)
								For k = 0 To shiftCols - 1
									objBase = arrVR(baseRC + delNum + k)
									If k = 0 Then
										objBase.Remove("mc")
									Else
										objBase("mc") = k
									End If
								Next
							Next
						End If
					End If
				Next
			End If
		End If


		Dim l1 As Integer = arrV.Count
		For i = 0 To l1 - 1
			' Removal applies to every row, not only the merged range.
			arrV(i).RemoveRange(baseRC, delNum)
		Next


	End Sub
End Class
