' Inserts and removes whole rows or columns across the per-cell stores of a shared RaltaLia, and
' clears chosen groups of a single cell's settings. Add and Remove share one shape: a
' DictMerge.MergeAdjust is built for the affected range, merges are released, the grid's row or
' column count and each store are shifted, and the same MergeAdjust object then sets merges again.
' DeleteCellProperty works on one cell and can also drop the focus when that cell lies inside the
' focused range.
Namespace Infrastructure

Friend Class KfgOperation

    ''' <summary>
    ''' Shared RaltaLia that owns the grid counts, the property stores and the focus state this
    ''' class edits; set only by the constructor.
    ''' </summary>
    Private CKG As RaltaLia

    ''' <summary>
    ''' Inserts count rows or columns at firstIndex, with cellTypeA choosing which. The MergeAdjust
    ''' is built before anything changes and gets -1 for the last index, which add mode does not
    ''' take.
    ''' </summary>
    Friend Sub Add(ByVal firstIndex As Integer, ByVal count As Integer, ByVal cellTypeA As CellKind)

        'セルの結合を解除
        Dim MergeAdjustA As New DictMerge.MergeAdjust(CKG, firstIndex, -1, count, cellTypeA, AddRemove.Add)

        ' The row or column count grows first, before merges are released and the stores shifted;
        ' Remove shrinks its count only after its stores are shifted. Any cellTypeA other than Row
        ' or Column leaves both counts unchanged but still calls every store's Add.
        Select Case cellTypeA
            Case CellKind.Row
                CKG.DicGrid.Rows += count

            Case CellKind.Column
                CKG.DicGrid.Cols += count

        End Select

        MergeAdjustA.RemoveMerge()
        ' Each store gets the same firstIndex, count and kind so their entries stay aligned with
        ' one another. A store left off this list would not be shifted by an insertion, and Remove
        ' keeps a matching list of the same stores.
        CKG.DicGrid.Add(firstIndex, count, cellTypeA)
        CKG.DicValue.Add(firstIndex, count, cellTypeA)
        CKG.DicValComment.Add(firstIndex, count, cellTypeA)
        CKG.DicValExpression.Add(firstIndex, count, cellTypeA)
        CKG.DicFont.Add(firstIndex, count, cellTypeA)
        CKG.DicBackColor.Add(firstIndex, count, cellTypeA)
        CKG.DicVisible.Add(firstIndex, count, cellTypeA)
        CKG.DicHeight.Add(firstIndex, count, cellTypeA)
        CKG.DicWidth.Add(firstIndex, count, cellTypeA)
        CKG.DicAppearance.Add(firstIndex, count, cellTypeA)
        CKG.DicBackColorGradient.Add(firstIndex, count, cellTypeA)
        CKG.DicForeColor.Add(firstIndex, count, cellTypeA)
        CKG.DicStringFormat.Add(firstIndex, count, cellTypeA)
        CKG.DicFormat.Add(firstIndex, count, cellTypeA)
        CKG.DicResizing.Add(firstIndex, count, cellTypeA)
        CKG.DicWallPaper.Add(firstIndex, count, cellTypeA)
        CKG.DicWallPaperMethod.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameTopColor.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameLeftColor.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameBottomColor.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameRightColor.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameTopWidth.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameLeftWidth.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameBottomWidth.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameRightWidth.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameTopCompoundArray.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameLeftCompoundArray.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameBottomCompoundArray.Add(firstIndex, count, cellTypeA)
        CKG.DicFrameRightCompoundArray.Add(firstIndex, count, cellTypeA)
        CKG.DicValData.Add(firstIndex, count, cellTypeA)
        CKG.DicCellType.Add(firstIndex, count, cellTypeA)
        CKG.DicValIcon.Add(firstIndex, count, cellTypeA)
        CKG.DicComboItem.Add(firstIndex, count, cellTypeA)
        CKG.DicIconSize.Add(firstIndex, count, cellTypeA)
        CKG.DicEditable.Add(firstIndex, count, cellTypeA)
        CKG.DicCanFocus.Add(firstIndex, count, cellTypeA)
        CKG.DicImeMode.Add(firstIndex, count, cellTypeA)
        CKG.DicValCellToolTip.Add(firstIndex, count, cellTypeA)
        CKG.DicMultiLine.Add(firstIndex, count, cellTypeA)

        'セルの結合を設定
        MergeAdjustA.NewMerge()

    End Sub

    ''' <summary>
    ''' Removes the inclusive range firstIndex to lastIndex of rows or columns; the MergeAdjust
    ''' receives -1 for the count, which remove mode does not take.
    ''' </summary>
    Friend Sub Remove(ByVal firstIndex As Integer, ByVal lastIndex As Integer, ByVal cellTypeA As CellKind)

        'セルの結合を解除
        Dim MergeAdjustA As New DictMerge.MergeAdjust(CKG, firstIndex, lastIndex, -1, cellTypeA, AddRemove.Remove)

        ' As in Add, merges are released before any store or count is changed.
        MergeAdjustA.RemoveMerge()

        CKG.DicGrid.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicValue.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicValComment.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicValExpression.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFont.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicBackColor.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicVisible.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicHeight.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicWidth.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicAppearance.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicBackColorGradient.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicForeColor.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicStringFormat.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFormat.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicResizing.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicWallPaper.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicWallPaperMethod.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameTopColor.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameLeftColor.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameBottomColor.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameRightColor.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameTopWidth.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameLeftWidth.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameBottomWidth.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameRightWidth.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameTopCompoundArray.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameLeftCompoundArray.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameBottomCompoundArray.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicFrameRightCompoundArray.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicValData.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicCellType.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicValIcon.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicComboItem.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicIconSize.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicEditable.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicCanFocus.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicImeMode.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicValCellToolTip.Remove(firstIndex, lastIndex, cellTypeA)
        CKG.DicMultiLine.Remove(firstIndex, lastIndex, cellTypeA)

        ' The range is inclusive, so the count drops by lastIndex - firstIndex + 1: removing rows
        ' 3 to 5 lowers Rows by 3. As in Add, other kinds leave both counts unchanged.
        Select Case cellTypeA
            Case CellKind.Row
                CKG.DicGrid.Rows -= (lastIndex - firstIndex + 1)

            Case CellKind.Column
                CKG.DicGrid.Cols -= (lastIndex - firstIndex + 1)

        End Select

        'セルの結合を設定
        MergeAdjustA.NewMerge()

    End Sub

    ''' <summary>
    ''' Clears chosen groups of settings for the single cell at (row, col). Each Boolean enables one
    ''' group on its own, so passing all False changes nothing.
    ''' </summary>
    Friend Sub DeleteCellProperty(ByVal row As Integer, ByVal col As Integer, ByVal values As Boolean, ByVal cellStyles As Boolean, ByVal flameStyles As Boolean, ByVal withOutFocus As Boolean)
        ' Value stores are deleted by position only, without the CellKind argument the style
        ' stores below receive.
        If values Then
            CKG.DicValue.Delete(row, col)
            CKG.DicValComment.Delete(row, col)
            CKG.DicValData.Delete(row, col)
            CKG.DicValExpression.Delete(row, col)
            CKG.DicValIcon.Delete(row, col)
            CKG.DicValCellToolTip.Delete(row, col)
        End If
        ' Only the Cell-level entries of the listed stores are removed. Height, width, visibility,
        ' resizing and focusability are not in this group and keep their values.
        If cellStyles Then
            CKG.DicCellType.Delete(row, col, CellKind.Cell)
            CKG.DicFont.Delete(row, col, CellKind.Cell)
            CKG.DicBackColor.Delete(row, col, CellKind.Cell)
            CKG.DicAppearance.Delete(row, col, CellKind.Cell)
            CKG.DicBackColorGradient.Delete(row, col, CellKind.Cell)
            CKG.DicForeColor.Delete(row, col, CellKind.Cell)
            CKG.DicStringFormat.Delete(row, col, CellKind.Cell)
            CKG.DicFormat.Delete(row, col, CellKind.Cell)
            CKG.DicWallPaper.Delete(row, col, CellKind.Cell)
            CKG.DicWallPaperMethod.Delete(row, col, CellKind.Cell)
            CKG.DicComboItem.Delete(row, col, CellKind.Cell)
            CKG.DicIconSize.Delete(row, col, CellKind.Cell)
            CKG.DicEditable.Delete(row, col, CellKind.Cell)
            CKG.DicImeMode.Delete(row, col, CellKind.Cell)
            CKG.DicMultiLine.Delete(row, col, CellKind.Cell)
        End If
        ' Frame settings: colour, width and compound array for each of the four edges, twelve
        ' stores in all.
        If flameStyles Then
            CKG.DicFrameTopColor.Delete(row, col, CellKind.Cell)
            CKG.DicFrameLeftColor.Delete(row, col, CellKind.Cell)
            CKG.DicFrameBottomColor.Delete(row, col, CellKind.Cell)
            CKG.DicFrameRightColor.Delete(row, col, CellKind.Cell)
            CKG.DicFrameTopWidth.Delete(row, col, CellKind.Cell)
            CKG.DicFrameLeftWidth.Delete(row, col, CellKind.Cell)
            CKG.DicFrameBottomWidth.Delete(row, col, CellKind.Cell)
            CKG.DicFrameRightWidth.Delete(row, col, CellKind.Cell)
            CKG.DicFrameTopCompoundArray.Delete(row, col, CellKind.Cell)
            CKG.DicFrameLeftCompoundArray.Delete(row, col, CellKind.Cell)
            CKG.DicFrameBottomCompoundArray.Delete(row, col, CellKind.Cell)
            CKG.DicFrameRightCompoundArray.Delete(row, col, CellKind.Cell)
        End If
        If withOutFocus Then
            ' The focused range is tested inclusively on both axes. With focus on rows 2 to 4 and
            ' columns 1 to 3, clearing (3, 2) removes the focus, while (5, 2) or (3, 4) leaves it.
            If CKG.FocusingA.IndexForPos.Row1 <= row AndAlso CKG.FocusingA.IndexForPos.Row2 >= row AndAlso CKG.FocusingA.IndexForPos.Col1 <= col AndAlso CKG.FocusingA.IndexForPos.Col2 >= col Then
                CKG.FocusingA.SetNoFocus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the shared RaltaLia; no other setup is needed before calling the methods.
    ''' </summary>
    Public Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub

End Class

End Namespace
