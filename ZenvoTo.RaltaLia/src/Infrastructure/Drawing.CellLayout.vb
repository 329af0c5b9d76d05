' Builds the grid's per-paint layout from the CKG settings. Rows are laid out first, then columns.
' In each walk the fixed ones come first, then those from TopRow or LeftCol. Each visible one is
' packed into DAT_ArrayRow or DAT_ArrayCol with a running pixel position until the frame area's
' bottom or right edge is reached, and the point where the walk stops sets the scrollbar flags and
' the last-shown indices. DAT_ArrayCell then gets one RectangleStyle per row slot and column slot:
' merged cells resolve to their origin, style and value data are copied, the frame edges to draw
' are chosen, and a content rectangle is cut inside the frame. DAT_DicIndexToPosition is refilled
' as a map from grid cell to slot. A final pass over the merge regions recorded during the cell
' loop gives each region's top-left slot a content rectangle covering the whole visible span, so
' each step depends on the one before having finished.
Option Strict On
Imports System.Drawing.Drawing2D
Namespace Infrastructure
    Partial Public Class Drawing

        ''' <summary>
        ''' データ作成
        ''' </summary>
        Private Sub MakeDataForCell()
            ' With no rows or no columns every layout array is emptied to upper bound -1, so loops
            ' that run to GetUpperBound see no slots, and both scrollbars are hidden.
            If CKG.DicGrid.Cols <= 0 OrElse CKG.DicGrid.Rows <= 0 Then
                ReDim Preserve DAT_ArrayRow(-1)
                ReDim Preserve DAT_ArrayCol(-1)
                ReDim DAT_ArrayCell(-1, -1)
                DAT_VerticalScrollVisible = False
                DAT_HorizontalScrollVisible = False
                Exit Sub
            End If


            Rem 行の構築
            If DAT_ArrayRow.GetUpperBound(0) < 0 Then
                ' An empty array gets 101 working slots (0 to 100). Both exits of the walk trim it
                ' back to the used count, and a later call reuses that trimmed array and grows it
                ' in steps of 100.
                ReDim Preserve DAT_ArrayRow(100)
            End If
            If DAT_ArrayCol.GetUpperBound(0) < 0 Then
                ReDim Preserve DAT_ArrayCol(100)
            End If
            ' MC_OneTime makes the jump from the fixed rows to TopRow happen once.
            ' MC_TopViewRowPosA is set below to the first slot with positive height, and the frame
            ' logic uses it to tell the top edge row from interior rows.
            MC_TopViewRowPosA = -1
            MC_CountsA = -1
            MC_Index = 0
            MC_OneTime = True
            Do
                ' Rows 0 to FixedRows-1 are laid out first, then the index jumps to TopRow, so the
                ' rows scrolled off between them get no slot. Example: FixedRows 1 and TopRow 10
                ' give slots for rows 0, 10, 11 and so on.
                If MC_OneTime = True AndAlso MC_Index >= CKG.DicGrid.FixedRows Then
                    MC_Index = CKG.DicGrid.TopRow
                    MC_OneTime = False
                End If
                ' Hidden rows get no slot, so slot numbers and grid row indices differ; Index
                ' keeps the mapping back to the grid.
                If CKG.DicVisible.GetValue(MC_Index, -1, CellKind.Row) = True Then
                    MC_CountsA = MC_CountsA + 1
                    DAT_ArrayRow(MC_CountsA).Index = MC_Index
                    DAT_ArrayRow(MC_CountsA).UserResizing = CKG.Row(MC_Index).Resizing
                    DAT_ArrayRow(MC_CountsA).Size = CKG.DicHeight.GetValue(MC_Index, -1, CellKind.Row)
                    ' Positions accumulate from the frame area's top, each slot starting where the
                    ' previous one ends.
                    If MC_CountsA = 0 Then
                        DAT_ArrayRow(MC_CountsA).Location = DAT_GridFlameStyle.AreaRect.Top
                    Else
                        DAT_ArrayRow(MC_CountsA).Location = DAT_ArrayRow(MC_CountsA - 1).Location + DAT_ArrayRow(MC_CountsA - 1).Size
                    End If

                    ' A zero-height slot still exists but is not taken as the top row, so
                    ' zero-height rows at the top don't receive the outer top edge.
                    If MC_TopViewRowPosA = -1 AndAlso DAT_ArrayRow(MC_CountsA).Size > 0 Then
                        MC_TopViewRowPosA = MC_CountsA
                    End If
                    ' The walk stops at the first row that reaches the area's bottom, keeping that
                    ' partly shown row. Example: Top 0, Bottom 100 and rows 20 high give slots at
                    ' 0, 20, 40, 60 and 80; since 80+20 >= 100 the walk stops after five slots and
                    ' shows the vertical scrollbar.
                    If DAT_ArrayRow(MC_CountsA).Location + DAT_ArrayRow(MC_CountsA).Size >= DAT_GridFlameStyle.AreaRect.Bottom Then
                        'これ以降は表示なし
                        ReDim Preserve DAT_ArrayRow(MC_CountsA)
                        DAT_VerticalScrollVisible = True
                        ' On this path DAT_RowViewMaxIndex is the grid index of the partly shown
                        ' last row.
                        DAT_RowViewMaxIndex = MC_Index
                        Exit Do
                    Else
                        ' Capacity grows before the next increment can write past the end of the
                        ' array.
                        If MC_CountsA >= DAT_ArrayRow.GetUpperBound(0) Then
                            ReDim Preserve DAT_ArrayRow(DAT_ArrayRow.GetUpperBound(0) + 100)
                        End If
                    End If
                End If
                MC_Index = MC_Index + 1
                ' Running out of rows before the area is full trims the array to the used count,
                ' which is -1 when no row got a slot. The scrollbar then shows only when the view
                ' is scrolled past the fixed rows.
                If MC_Index >= CKG.DicGrid.Rows Then
                    ReDim Preserve DAT_ArrayRow(MC_CountsA)

                    If CKG.DicGrid.TopRow <= CKG.DicGrid.FixedRows Then
                        DAT_VerticalScrollVisible = False
                    Else
                        DAT_VerticalScrollVisible = True
                    End If
                    ' On this path the max index is the grid's last row, Rows-1, whether or not
                    ' that row was visible.
                    DAT_RowViewMaxIndex = MC_Index - 1
                    Exit Do
                End If
            Loop
            ' DAT_RowViewMaxPos is the last row slot number, or -1 when no row got a slot.
            DAT_RowViewMaxPos = MC_CountsA

            Rem カラムの構築
            MC_LeftViewColPosA = -1
            MC_CountsA = -1
            MC_Index = 0
            MC_OneTime = True
            Do
                ' Columns follow the same scheme as rows: fixed columns first, then from LeftCol,
                ' stopping at the area's right edge. Example: FixedCols 2 and LeftCol 5 give slots
                ' for columns 0, 1, 5, 6 and so on.
                If MC_OneTime = True AndAlso MC_Index >= CKG.DicGrid.FixedCols Then
                    MC_Index = CKG.DicGrid.LeftCol
                    MC_OneTime = False
                End If
                If CKG.DicVisible.GetValue(-1, MC_Index, CellKind.Column) = True Then
                    MC_CountsA = MC_CountsA + 1
                    DAT_ArrayCol(MC_CountsA).Index = MC_Index
                    DAT_ArrayCol(MC_CountsA).UserResizing = CKG.Col(MC_Index).Resizing
                    DAT_ArrayCol(MC_CountsA).Size = CKG.DicWidth.GetValue(-1, MC_Index, CellKind.Column)
                    If MC_CountsA = 0 Then
                        DAT_ArrayCol(MC_CountsA).Location = DAT_GridFlameStyle.AreaRect.Left
                    Else
                        DAT_ArrayCol(MC_CountsA).Location = DAT_ArrayCol(MC_CountsA - 1).Location + DAT_ArrayCol(MC_CountsA - 1).Size
                    End If

                    If MC_LeftViewColPosA = -1 AndAlso DAT_ArrayCol(MC_CountsA).Size > 0 AndAlso CKG.DicVisible.GetValue(-1, MC_Index, CellKind.Column) = True Then
                        MC_LeftViewColPosA = MC_CountsA
                    End If
                    ' The column that reaches the area's right edge is kept as the last, partly
                    ' shown slot, and the horizontal scrollbar is shown.
                    If DAT_ArrayCol(MC_CountsA).Location + DAT_ArrayCol(MC_CountsA).Size >= DAT_GridFlameStyle.AreaRect.Right Then
                        'これ以降は表示なし
                        ReDim Preserve DAT_ArrayCol(MC_CountsA)
                        DAT_HorizontalScrollVisible = True
                        DAT_ColViewMaxIndex = MC_Index
                        Exit Do
                    Else
                        If MC_CountsA >= DAT_ArrayCol.GetUpperBound(0) Then
                            ReDim Preserve DAT_ArrayCol(DAT_ArrayCol.GetUpperBound(0) + 100)
                        End If
                    End If
                End If
                MC_Index = MC_Index + 1
                ' As with rows, the scrollbar shows here only when LeftCol is past the fixed
                ' columns.
                If MC_Index >= CKG.DicGrid.Cols Then
                    ReDim Preserve DAT_ArrayCol(MC_CountsA)
                    If CKG.DicGrid.LeftCol <= CKG.DicGrid.FixedCols Then
                        DAT_HorizontalScrollVisible = False
                    Else
                        DAT_HorizontalScrollVisible = True
                    End If
                    DAT_ColViewMaxIndex = MC_Index - 1
                    Exit Do
                End If
            Loop
            DAT_ColViewMaxPos = MC_CountsA

            ' ReDim without Preserve discards the previous call's cells, so every slot is rebuilt
            ' below.
            ReDim DAT_ArrayCell(DAT_RowViewMaxPos, DAT_ColViewMaxPos)

            ' When no row or no column has a slot, the cell array has an empty dimension and the
            ' method returns before the merge bookkeeping and index map are reset.
            If DAT_RowViewMaxPos = -1 Then Exit Sub
            If DAT_ColViewMaxPos = -1 Then Exit Sub

            ' The merge bookkeeping and the grid-to-slot map are reset here so the cell loop
            ' refills them from this layout only.
            ReSetMergeAlready()
            DAT_DicIndexToPosition.Clear()

            For MC_LoopR = 0 To DAT_RowViewMaxPos
                For MC_LoopC = 0 To DAT_ColViewMaxPos

                    DAT_ArrayCell(MC_LoopR, MC_LoopC) = New RectangleStyle()
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).RowPos = MC_LoopR
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).ColPos = MC_LoopC

                    DAT_ArrayCell(MC_LoopR, MC_LoopC).IsInnerFrame = True

                    MC_RowIndex = DAT_ArrayRow(MC_LoopR).Index
                    MC_ColIndex = DAT_ArrayCol(MC_LoopC).Index

                    ' The Org indices keep the slot's own grid cell because MC_RowIndex and
                    ' MC_ColIndex may be redirected to a merge origin below. Frame widths, colours
                    ' and alignment are always read from the Org cell.
                    MC_RowOrgIndex = MC_RowIndex
                    MC_ColOrgIndex = MC_ColIndex

                    MC_Merge = CKG.DicMerge.GetValue(MC_RowIndex, MC_ColIndex)
                    MC_MergeDown = MC_Merge.MergeDown
                    MC_MergeRight = MC_Merge.MergeRight

                    If MC_Merge.IsMerged Then
                        ' This is the first covered cell met for a region whose origin has no slot
                        ' yet, for example because the origin's row or column is scrolled off or
                        ' hidden, so this slot stands in as the origin. The origin's merge data is
                        ' loaded and its spans are reduced by this cell's offset. Example: origin
                        ' (2,3) with MergeRight 4, met first at (2,5), gives MergeRight 4-(5-3)=2,
                        ' counted from this slot.
                        If MergeAlready(MC_Merge.MergeRow, MC_Merge.MergeCol) = False Then
                            MC_TempLastRow = MC_RowIndex
                            MC_TempLastCol = MC_ColIndex

                            MC_RowIndex = MC_Merge.MergeRow
                            MC_ColIndex = MC_Merge.MergeCol
                            MC_Merge = CKG.DicMerge.GetValue(MC_RowIndex, MC_ColIndex)
                            MC_MergeDown = MC_Merge.MergeDown
                            MC_MergeRight = MC_Merge.MergeRight

                            MC_Merge.MergeRight = MC_Merge.MergeRight - (MC_TempLastCol - MC_ColIndex)
                            MC_Merge.MergeDown = MC_Merge.MergeDown - (MC_TempLastRow - MC_RowIndex)
                        Else
                            ' The region has already been placed, so this covered cell reads its
                            ' style and value through the origin's indices.
                            GetMergedRowCol(MC_Merge.MergeRow, MC_Merge.MergeCol, DAT_ArrayCell(MC_LoopR, MC_LoopC).RowPos, DAT_ArrayCell(MC_LoopR, MC_LoopC).ColPos)
                            MC_RowIndex = MC_Merge.MergeRow
                            MC_ColIndex = MC_Merge.MergeCol
                        End If
                    End If

                    ' RowIndex and ColIndex hold the resolved indices, so every slot of a merge
                    ' region points at the same source cell.
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).RowIndex = MC_RowIndex
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).ColIndex = MC_ColIndex
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData = MC_Merge

                    MC_IndexToPositionA.RowPos = MC_LoopR
                    MC_IndexToPositionA.ColPos = MC_LoopC
                    MC_IndexToPositionA.Merge = MC_Merge
                    ' The grid-to-slot map is keyed by the resolved pair, so covered slots
                    ' register under their origin's key.
                    Call DAT_DicIndexToPosition.Add(MC_RowIndex, MC_ColIndex, MC_IndexToPositionA)

                    If MC_Merge.IsMerged = False Then
                        With DAT_ArrayCell(MC_LoopR, MC_LoopC)
                            .BackColor = CKG.DicBackColor.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .BackColorGradient = CKG.DicBackColorGradient.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .Font = CKG.DicFont.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .Format = CKG.DicFormat.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .ForeColor = CKG.DicForeColor.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .StringFormat = CKG.DicStringFormat.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .CellType = CType(CKG.DicCellType.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell), CellTypes)
                            .Editable = CKG.DicEditable.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                            .ImeMode = CType(CKG.DicImeMode.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell), ImeMode)
                            .Value = CKG.ValuesA.ValueString(MC_RowIndex, MC_ColIndex)
                            .Data = CKG.ValuesA.Data(MC_RowIndex, MC_ColIndex)
                            .Comment = CKG.ValuesA.Comment(MC_RowIndex, MC_ColIndex)
                            .Expression = CKG.ValuesA.Expression(MC_RowIndex, MC_ColIndex)
                            .Icon = CKG.ValuesA.Icon(MC_RowIndex, MC_ColIndex)
                            .ToolTip = CKG.ValuesA.CellToolTip(MC_RowIndex, MC_ColIndex)
                        End With
                    End If
                    ' Appearance follows the resolved cell, but frame widths and alignment come
                    ' from the slot's own cell, so each part of a region keeps its own border.
                    With DAT_ArrayCell(MC_LoopR, MC_LoopC)
                        .Appearance = CKG.DicAppearance.GetValue(MC_RowIndex, MC_ColIndex, CellKind.Cell)
                        .TopWidth = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).TopFrameStyle.Width
                        .LeftWidth = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).LeftFrameStyle.Width
                        .BottomWidth = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).BottomFrameStyle.Width
                        .RightWidth = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).RightFrameStyle.Width
                        .StringAlignment = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).TextStyle.StringAlignment
                    End With
                    ' Every edge starts as drawn and is switched off below; a zero or negative
                    ' width switches it off after the branches, whichever branch ran.
                    MC_DrawFlameA.Top = True
                    MC_DrawFlameA.Left = True
                    MC_DrawFlameA.Right = True
                    MC_DrawFlameA.Bottom = True
                    If MC_Merge.IsMerge = True Then
                        ' Only slots up to the top row draw a top edge, halved with Math.Floor
                        ' when the grid's own top frame has width (3 becomes 1). Interior slots
                        ' leave the top line to the bottom edge of the slot above, but keep the
                        ' width for the content inset.
                        If MC_LoopR <= MC_TopViewRowPosA Then
                            If CKG.Grid.TopFrameStyle.Width > 0 Then
                                DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth = CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth / 2R), Int32)
                            End If
                        Else
                            MC_DrawFlameA.Top = False
                        End If
                        If MC_LoopC <= MC_LeftViewColPosA Then
                            If CKG.Grid.LeftFrameStyle.Width > 0 Then
                                DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth = CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth / 2R), Int32)
                            End If
                        Else
                            MC_DrawFlameA.Left = False
                        End If
                        If MC_Merge.MergeRight <> 0 Then
                            DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth = 0
                        End If
                        If MC_Merge.MergeDown <> 0 Then
                            DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth = 0
                        End If
                        ' This records merge row, merge column, slot row and slot column; the
                        ' final pass reads them back from MC_AlreadyMerge rows 0 to 3 in that
                        ' order.
                        AddMergeAlready(MC_RowIndex, MC_ColIndex, MC_LoopR, MC_LoopC)
                    ElseIf MC_Merge.IsMerged = True Then
                        If MC_Merge.MergeRow = MC_RowOrgIndex Then
                            If MC_LoopR <= MC_TopViewRowPosA Then
                                If CKG.Grid.TopFrameStyle.Width > 0 Then
                                    DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth = CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth / 2R), Int32)
                                End If
                            Else
                                MC_DrawFlameA.Top = False
                            End If
                        Else
                            DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth = 0
                        End If
                        If MC_Merge.MergeCol = MC_ColOrgIndex Then
                            If MC_LoopC <= MC_LeftViewColPosA Then
                                If CKG.Grid.LeftFrameStyle.Width > 0 Then
                                    DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth = CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth / 2R), Int32)
                                End If
                            Else
                                MC_DrawFlameA.Left = False
                            End If
                        Else
                            DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth = 0
                        End If
                        If MC_Merge.MergeRow + MC_Merge.MergeOrgDown <> MC_RowOrgIndex Then
                            DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth = 0
                        End If
                        If MC_Merge.MergeCol + MC_Merge.MergeOrgRight <> MC_ColOrgIndex Then
                            DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth = 0
                        End If
                    Else
                        ' A plain cell uses the same top and left rule as an origin and keeps
                        ' bottom and right as they were read.
                        If MC_LoopR <= MC_TopViewRowPosA Then
                            If CKG.Grid.TopFrameStyle.Width > 0 Then
                                DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth = CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth / 2R), Int32)
                            End If
                        Else
                            MC_DrawFlameA.Top = False
                        End If
                        If MC_LoopC <= MC_LeftViewColPosA Then
                            If CKG.Grid.LeftFrameStyle.Width > 0 Then
                                DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth = CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth / 2R), Int32)
                            End If
                        Else
                            MC_DrawFlameA.Left = False
                        End If
                    End If
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth <= 0 Then
                        MC_DrawFlameA.Top = False
                    End If
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth <= 0 Then
                        MC_DrawFlameA.Left = False
                    End If
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth <= 0 Then
                        MC_DrawFlameA.Bottom = False
                    End If
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth <= 0 Then
                        MC_DrawFlameA.Right = False
                    End If
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).DrawFlame = MC_DrawFlameA
                    ' Colour and compound pattern come from the slot's own cell and the dash style
                    ' is always solid. Edges that are not drawn keep the RectangleStyle defaults.
                    If MC_DrawFlameA.Top = True Then
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).TopColor = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).TopFrameStyle.Color
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).TopCompoundArray = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).TopFrameStyle.CompoundArray
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).TopDashStyle = DashStyle.Solid
                    End If
                    If MC_DrawFlameA.Left = True Then
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftColor = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).LeftFrameStyle.Color
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftCompoundArray = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).LeftFrameStyle.CompoundArray
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftDashStyle = DashStyle.Solid
                    End If
                    If MC_DrawFlameA.Bottom = True Then
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomColor = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).BottomFrameStyle.Color
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomCompoundArray = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).BottomFrameStyle.CompoundArray
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomDashStyle = DashStyle.Solid
                    End If
                    If MC_DrawFlameA.Right = True Then
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).RightColor = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).RightFrameStyle.Color
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).RightCompoundArray = CKG.Cell(MC_RowOrgIndex, MC_ColOrgIndex).RightFrameStyle.CompoundArray
                        DAT_ArrayCell(MC_LoopR, MC_LoopC).RightDashStyle = DashStyle.Solid
                    End If

                    ' AreaRectForFlame is the full, uninset slot rectangle that the frame lines
                    ' are placed on.
                    MC_AreaRect.X = DAT_ArrayCol(MC_LoopC).Location
                    MC_AreaRect.Y = DAT_ArrayRow(MC_LoopR).Location
                    MC_AreaRect.Width = DAT_ArrayCol(MC_LoopC).Size
                    MC_AreaRect.Height = DAT_ArrayRow(MC_LoopR).Size

                    DAT_ArrayCell(MC_LoopR, MC_LoopC).AreaRectForFlame = MC_AreaRect

                    ' Outside any merge, the content rectangle is the slot shrunk by half of each
                    ' frame width: Ceiling on top and left, Floor on right and bottom, plus one
                    ' pixel per framed side when Appearance is not Flat. Example: X 100, width 50,
                    ' left and right width 3. Flat gives X 102 and width 47; non-Flat gives X 103
                    ' and width 45.
                    If MC_Merge.IsMergeOrMerged = False Then
                        If DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth > 0 Then
                            MC_TempInt32 = CType(Math.Ceiling(DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth / 2R), Int32)
                            MC_AreaRect.X = MC_AreaRect.X + MC_TempInt32
                            MC_AreaRect.Width = MC_AreaRect.Width - MC_TempInt32
                            If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                                MC_AreaRect.X = MC_AreaRect.X + 1
                                MC_AreaRect.Width = MC_AreaRect.Width - 1
                            End If
                        End If
                        If DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth > 0 Then
                            MC_AreaRect.Width = MC_AreaRect.Width - CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth / 2R), Int32)
                            If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                                MC_AreaRect.Width = MC_AreaRect.Width - 1
                            End If
                        End If
                        If DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth > 0 Then
                            MC_TempInt32 = CType(Math.Ceiling(DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth / 2R), Int32)
                            MC_AreaRect.Y = MC_AreaRect.Y + MC_TempInt32
                            MC_AreaRect.Height = MC_AreaRect.Height - MC_TempInt32
                            If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                                MC_AreaRect.Y = MC_AreaRect.Y + 1
                                MC_AreaRect.Height = MC_AreaRect.Height - 1
                            End If
                        End If
                        If DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth > 0 Then
                            MC_AreaRect.Height = MC_AreaRect.Height - CType(Math.Floor(DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth / 2R), Int32)
                            If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                                MC_AreaRect.Height = MC_AreaRect.Height - 1
                            End If
                        End If
                        ' The size is clamped so a narrow slot with thick frames never gets a
                        ' negative size.
                        If MC_AreaRect.Height < 0 Then MC_AreaRect.Height = 0
                        If MC_AreaRect.Width < 0 Then MC_AreaRect.Width = 0
                    End If
                    ' Merge slots keep the plain slot rectangle here; the pass below replaces it
                    ' for each region's recorded top-left slot.
                    DAT_ArrayCell(MC_LoopR, MC_LoopC).AreaRect = MC_AreaRect
                Next MC_LoopC
            Next MC_LoopR
            ' For each recorded region, the pass starts at its top-left slot and walks the visible
            ' slots that still resolve to the same origin. This gives the region's size and its
            ' thickest outer frame on each side.
            For MC_LoopI = 0 To MC_AlreadyMerge.GetUpperBound(1)
                MC_LoopR = MC_AlreadyMerge(2, MC_LoopI)
                MC_LoopC = MC_AlreadyMerge(3, MC_LoopI)
                MC_MaxTopWidth = 0
                MC_MaxLeftWidth = 0
                MC_MaxRightWidth = 0
                MC_MaxBottomWidth = 0
                MC_AreaRect.X = DAT_ArrayCol(MC_LoopC).Location
                MC_AreaRect.Y = DAT_ArrayRow(MC_LoopR).Location
                MC_AreaRect.Width = 0
                MC_AreaRect.Height = 0
                ' This walk runs right along the top row, summing column widths and keeping the
                ' thickest top width. The bound test comes first in the OrElse, so the index never
                ' reads past the last column, and the region is clipped to the visible slots.
                ' MC_MaxRightPos ends as the region's last column slot.
                Do
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth > MC_MaxTopWidth Then
                        MC_MaxTopWidth = DAT_ArrayCell(MC_LoopR, MC_LoopC).TopWidth
                    End If
                    MC_AreaRect.Width = MC_AreaRect.Width + DAT_ArrayCol(MC_LoopC).Size

                    MC_LoopC = MC_LoopC + 1
                    If MC_LoopC > DAT_ArrayCell.GetUpperBound(1) OrElse DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeRow <> MC_AlreadyMerge(0, MC_LoopI) OrElse DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeCol <> MC_AlreadyMerge(1, MC_LoopI) Then
                        MC_MaxRightPos = MC_LoopC - 1
                        Exit Do
                    End If
                Loop
                MC_LoopC = MC_AlreadyMerge(3, MC_LoopI)
                ' This walk runs down the left column the same way, giving the height, the
                ' thickest left width and MC_MaxBottomPos.
                Do
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth > MC_MaxLeftWidth Then
                        MC_MaxLeftWidth = DAT_ArrayCell(MC_LoopR, MC_LoopC).LeftWidth
                    End If
                    MC_AreaRect.Height = MC_AreaRect.Height + DAT_ArrayRow(MC_LoopR).Size

                    MC_LoopR = MC_LoopR + 1
                    If MC_LoopR > DAT_ArrayCell.GetUpperBound(0) OrElse DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeRow <> MC_AlreadyMerge(0, MC_LoopI) OrElse DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeCol <> MC_AlreadyMerge(1, MC_LoopI) Then
                        MC_MaxBottomPos = MC_LoopR - 1
                        Exit Do
                    End If
                Loop
                MC_LoopR = MC_AlreadyMerge(2, MC_LoopI)
                MC_LoopC = MC_MaxRightPos
                ' This walk runs down the right-most column found above to get the thickest right
                ' width.
                Do
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth > MC_MaxRightWidth Then
                        MC_MaxRightWidth = DAT_ArrayCell(MC_LoopR, MC_LoopC).RightWidth
                    End If
                    MC_LoopR = MC_LoopR + 1
                    If MC_LoopR <= DAT_ArrayCell.GetUpperBound(0) AndAlso
                         DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeRow = MC_AlreadyMerge(0, MC_LoopI) AndAlso
                         DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeCol = MC_AlreadyMerge(1, MC_LoopI) Then Continue Do
                    Exit Do
                Loop

                MC_LoopR = MC_MaxBottomPos
                MC_LoopC = MC_AlreadyMerge(3, MC_LoopI)
                ' This walk runs along the bottom row found above to get the thickest bottom
                ' width.
                Do
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth > MC_MaxBottomWidth Then
                        MC_MaxBottomWidth = DAT_ArrayCell(MC_LoopR, MC_LoopC).BottomWidth
                    End If
                    MC_LoopC = MC_LoopC + 1
                    If MC_LoopC <= DAT_ArrayCell.GetUpperBound(1) AndAlso
                       DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeRow = MC_AlreadyMerge(0, MC_LoopI) AndAlso
                       DAT_ArrayCell(MC_LoopR, MC_LoopC).MergeData.MergeCol = MC_AlreadyMerge(1, MC_LoopI) Then Continue Do
                    Exit Do
                Loop

                ' The inset uses the same halving and non-Flat rule as single cells, with the
                ' top-left slot's Appearance. Example: two slots 40 and 30 wide starting at X 100,
                ' with a left maximum of 2 and Flat, give width 70, then X 101 and width 69.
                MC_LoopR = MC_AlreadyMerge(2, MC_LoopI)
                MC_LoopC = MC_AlreadyMerge(3, MC_LoopI)
                If MC_MaxLeftWidth > 0 Then
                    MC_TempInt32 = CType(Math.Ceiling(MC_MaxLeftWidth / 2R), Int32)
                    MC_AreaRect.X = MC_AreaRect.X + MC_TempInt32
                    MC_AreaRect.Width = MC_AreaRect.Width - MC_TempInt32
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                        MC_AreaRect.X = MC_AreaRect.X + 1
                        MC_AreaRect.Width = MC_AreaRect.Width - 1
                    End If
                End If
                If MC_MaxRightWidth > 0 Then
                    MC_AreaRect.Width = MC_AreaRect.Width - CType(Math.Floor(MC_MaxRightWidth / 2R), Int32)
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                        MC_AreaRect.Width = MC_AreaRect.Width - 1
                    End If
                End If
                If MC_MaxTopWidth > 0 Then
                    MC_TempInt32 = CType(Math.Ceiling(MC_MaxTopWidth / 2R), Int32)
                    MC_AreaRect.Y = MC_AreaRect.Y + MC_TempInt32
                    MC_AreaRect.Height = MC_AreaRect.Height - MC_TempInt32
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                        MC_AreaRect.Y = MC_AreaRect.Y + 1
                        MC_AreaRect.Height = MC_AreaRect.Height - 1
                    End If
                End If
                If MC_MaxBottomWidth > 0 Then
                    MC_AreaRect.Height = MC_AreaRect.Height - CType(Math.Floor(MC_MaxBottomWidth / 2R), Int32)
                    If DAT_ArrayCell(MC_LoopR, MC_LoopC).Appearance <> CellFrameAppearance.Flat Then
                        MC_AreaRect.Height = MC_AreaRect.Height - 1
                    End If
                End If
                If MC_AreaRect.Height < 0 Then MC_AreaRect.Height = 0
                If MC_AreaRect.Width < 0 Then MC_AreaRect.Width = 0
                ' Only the top-left slot receives the region's content rectangle; the other slots
                ' keep their own slot rectangles.
                DAT_ArrayCell(MC_LoopR, MC_LoopC).AreaRect = MC_AreaRect
            Next MC_LoopI
        End Sub
    End Class
End Namespace
