Imports System.Windows.Forms
Imports System.Drawing
Imports System.Text
Imports System.Data

Namespace Infrastructure

 ''' <summary>
 ''' Grid sorting.
 ''' </summary>
 Public Class Sorting
  Private CKG As RaltaLia
  ''' <summary>
  ''' Set for the whole of Sort, so a nested call, such as a header click handled during
  ''' Application.DoEvents, returns without sorting.
  ''' </summary>
  Private IsSorting As Boolean

  Private Structure CellData
   Friend Value As String
   Friend Data As String
   Friend Comment As String
   Friend Expression As String
   Friend Icon As Icon
   Friend CellToolTip As String
   Friend ID As Integer
  End Structure
#Region "HorizontalSort"
  ''' <summary>
  ''' Sorting grid values in horizontal direction by order by up to three key rows.
  ''' </summary>
  ''' <param name="row1">A key row. Range: 0 or positive value</param>
  ''' <param name="row1order">Sorting order for a key row</param>
  ''' <param name="row1sortType">Sorting type for a key row</param>
  ''' <param name="row2">A key row. Range: 0 or positive value</param>
  ''' <param name="row2order">Sorting order for a key row</param>
  ''' <param name="row2sortType">Sorting type for a key row</param>
  ''' <param name="row3">A key row. Range: 0 or positive value</param>
  ''' <param name="row3order">Sorting order for a key row</param>
  ''' <param name="row3sortType">Sorting type for a key row</param>
  Public Sub HorizontalSort(ByVal row1 As Integer, ByVal row1order As SortOrder, ByVal row1sortType As SortType _
      , ByVal row2 As Integer, ByVal row2order As SortOrder, ByVal row2sortType As SortType _
      , ByVal row3 As Integer, ByVal row3order As SortOrder, ByVal row3sortType As SortType)

   ' Every key row must lie inside the grid, fixed rows included. The check runs before Sort, so
   ' nothing is touched on bad input.
   If row1 < 0 OrElse row1 >= CKG.DicGrid.Rows OrElse row2 < 0 OrElse row2 >= CKG.DicGrid.Rows OrElse row3 < 0 OrElse row3 >= CKG.DicGrid.Rows Then
    Throw New InvalidAccessException(CKG.ResMan.GetString("Err035"))
   End If

   Sort(row1, row1order, row1sortType, row2, row2order, row2sortType, row3, row3order, row3sortType, HV.Horizontal)
  End Sub

  ''' <summary>
  ''' Sorting grid values in horizontal direction by order by up to two key rows.
  ''' </summary>
  ''' <param name="row1">A key row. Range: 0 or positive value</param>
  ''' <param name="row1order">Sorting order for a key row</param>
  ''' <param name="row1sortType">Sorting type for a key row</param>
  ''' <param name="row2">A key row. Range: 0 or positive value</param>
  ''' <param name="row2order">Sorting order for a key row</param>
  ''' <param name="row2sortType">Sorting type for a key row</param>
  Public Sub HorizontalSort(ByVal row1 As Integer, ByVal row1order As SortOrder, ByVal row1sortType As SortType _
      , ByVal row2 As Integer, ByVal row2order As SortOrder, ByVal row2sortType As SortType)

   If row1 < 0 OrElse row1 >= CKG.DicGrid.Rows OrElse row2 < 0 OrElse row2 >= CKG.DicGrid.Rows Then
    Throw New InvalidAccessException(CKG.ResMan.GetString("Err035"))
   End If

   ' A key of -1 means unused. SortDataView skips it, so the order and type passed with it are
   ' ignored.
   Sort(row1, row1order, row1sortType, row2, row2order, row2sortType, -1, SortOrder.Ascending, SortType.ByString, HV.Horizontal)
  End Sub

  ''' <summary>
  ''' Sorting grid values in horizontal direction by order by a key row.
  ''' </summary>
  ''' <param name="row1">A key row. Range: 0 or positive value</param>
  ''' <param name="row1order">Sorting order for a key row</param>
  ''' <param name="row1sortType">Sorting type for a key row</param>
  Public Sub HorizontalSort(ByVal row1 As Integer, ByVal row1order As SortOrder, ByVal row1sortType As SortType)

   If row1 < 0 OrElse row1 >= CKG.DicGrid.Rows Then
    Throw New InvalidAccessException(CKG.ResMan.GetString("Err035"))
   End If

   Sort(row1, row1order, row1sortType, -1, SortOrder.Ascending, SortType.ByString, -1, SortOrder.Ascending, SortType.ByString, HV.Horizontal)
  End Sub

  ''' <summary>
  ''' Sorting grid values in vertical direction by order by up to three key columns.
  ''' </summary>
  ''' <param name="col1">A key column. Range: 0 or positive value</param>
  ''' <param name="col1order">Sorting order for a key column</param>
  ''' <param name="col1sorttype">Sorting type for a key column</param>
  ''' <param name="col2">A key column. Range: 0 or positive value</param>
  ''' <param name="col2order">Sorting order for a key column</param>
  ''' <param name="col2sorttype">Sorting type for a key column</param>
  ''' <param name="col3">A key column. Range: 0 or positive value</param>
  ''' <param name="col3order">Sorting order for a key column</param>
  ''' <param name="col3sorttype">Sorting type for a key column</param>
  Public Sub VerticalSort(ByVal col1 As Integer, ByVal col1order As SortOrder, ByVal col1sorttype As SortType _
      , ByVal col2 As Integer, ByVal col2order As SortOrder, ByVal col2sorttype As SortType _
      , ByVal col3 As Integer, ByVal col3order As SortOrder, ByVal col3sorttype As SortType)

   ' Same rule as HorizontalSort, checked against the column count.
   If col1 < 0 OrElse col1 >= CKG.DicGrid.Cols OrElse col2 < 0 OrElse col2 >= CKG.DicGrid.Cols OrElse col3 < 0 OrElse col3 >= CKG.DicGrid.Cols Then
    Throw New InvalidAccessException(CKG.ResMan.GetString("Err038"))
   End If

   Sort(col1, col1order, col1sorttype, col2, col2order, col2sorttype, col3, col3order, col3sorttype, HV.Vertical)
  End Sub

  ''' <summary>
  ''' Sorting grid values in vertical direction by order by up to two key columns.
  ''' </summary>
  ''' <param name="col1">A key column. Range: 0 or positive value</param>
  ''' <param name="col1order">Sorting order for a key column</param>
  ''' <param name="col1sorttype">Sorting type for a key column</param>
  ''' <param name="col2">A key column. Range: 0 or positive value</param>
  ''' <param name="col2order">Sorting order for a key column</param>
  ''' <param name="col2sorttype">Sorting type for a key column</param>
  Public Sub VerticalSort(ByVal col1 As Integer, ByVal col1order As SortOrder, ByVal col1sorttype As SortType _
      , ByVal col2 As Integer, ByVal col2order As SortOrder, ByVal col2sorttype As SortType)

   If col1 < 0 OrElse col1 >= CKG.DicGrid.Cols OrElse col2 < 0 OrElse col2 >= CKG.DicGrid.Cols Then
    Throw New InvalidAccessException(CKG.ResMan.GetString("Err038"))
   End If

   Sort(col1, col1order, col1sorttype, col2, col2order, col2sorttype, -1, SortOrder.Ascending, SortType.ByString, HV.Vertical)
  End Sub

  ''' <summary>
  ''' Sorting grid values in vertical direction by order by a key column.
  ''' </summary>
  ''' <param name="col1">A key column. Range: 0 or positive value</param>
  ''' <param name="col1order">Sorting order for a key column</param>
  ''' <param name="col1sorttype">Sorting type for a key column</param>
  Public Sub VerticalSort(ByVal col1 As Integer, ByVal col1order As SortOrder, ByVal col1sorttype As SortType)

   If col1 < 0 OrElse col1 >= CKG.DicGrid.Cols Then
    Throw New InvalidAccessException(CKG.ResMan.GetString("Err038"))
   End If

   Sort(col1, col1order, col1sorttype, -1, SortOrder.Ascending, SortType.ByString, -1, SortOrder.Ascending, SortType.ByString, HV.Vertical)
  End Sub
#End Region

  ''' <summary>
  ''' Null or empty text becomes DBNull, so empty cells sort as nulls, which a DataView places
  ''' before any value in ascending order.
  ''' </summary>
  Private Function EmptyToDbNull(ByVal value As String) As Object
   If String.IsNullOrEmpty(value) Then
    Return DBNull.Value
   Else
    Return value
   End If
  End Function

  ''' <summary>
  ''' Sorting of the grid using DataView.
  ''' </summary>
  ''' <param name="e">SortEventArgs</param>
  ''' <returns>Sorted DataView.</returns>
  Private Function SortDataView(ByVal e As SortEventArgs) As DataView
   ' Builds one table row per movable row (vertical) or column (horizontal), holding its key
   ' values and its original index, and returns a view ordered by those keys.
   Dim dt As DataTable
   Dim dr As DataRow
   Dim dv As DataView
   Dim sb As StringBuilder
   Dim ir As Integer
   Dim ic As Integer

   ' Create data for sorting.
   dt = New DataTable
   ' Each key has a decimal column and a text column. A number key fills the decimal column when
   ' the cell parses with CDec (current culture) and the text column otherwise. A text key fills
   ' only the text column.
   dt.Columns.Add(New DataColumn("k1d", Type.GetType("System.Decimal")))
   dt.Columns.Add(New DataColumn("k1s", Type.GetType("System.String")))
   dt.Columns.Add(New DataColumn("k2d", Type.GetType("System.Decimal")))
   dt.Columns.Add(New DataColumn("k2s", Type.GetType("System.String")))
   dt.Columns.Add(New DataColumn("k3d", Type.GetType("System.Decimal")))
   dt.Columns.Add(New DataColumn("k3s", Type.GetType("System.String")))
   ' Absolute index of the source row or column, which Sort reads back to find where each cell
   ' came from.
   dt.Columns.Add(New DataColumn("lineNumber", Type.GetType("System.Decimal")))

   Select Case e.HV
    Case HV.Vertical
     ' Fixed rows are never sorted. Only rows FixedRows to Rows - 1 get a table row.
     For ir = 0 To CKG.Rows - 1 - CKG.FixedRows
      dr = dt.NewRow
      If e.key1sorttype = SortType.ByNumber Then
       Try
        ' Empty text also fails CDec and lands in k1s as DBNull, leaving both key columns null.
        dr(0) = CDec(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key1))
       Catch ex As Exception
        dr(1) = EmptyToDbNull(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key1))
       End Try
      Else
       dr(1) = EmptyToDbNull(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key1))
      End If
      ' Keys 2 and 3 are optional. A key of -1 leaves both of its columns DBNull.
      If e.key2 >= 0 Then
       If e.key2sorttype = SortType.ByNumber Then
        Try
         dr(2) = CDec(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key2))
        Catch ex As Exception
         dr(3) = EmptyToDbNull(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key2))
        End Try
       Else
        dr(3) = EmptyToDbNull(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key2))
       End If
      End If
      If e.key3 >= 0 Then
       If e.key3sorttype = SortType.ByNumber Then
        Try
         dr(4) = CDec(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key3))
        Catch ex As Exception
         dr(5) = EmptyToDbNull(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key3))
        End Try
       Else
        dr(5) = EmptyToDbNull(CKG.ValuesA.ValueString(ir + CKG.FixedRows, e.key3))
       End If
      End If
      ' Offset by FixedRows, so the value indexes the snapshot taken in Sort directly.
      dr(6) = ir + CKG.FixedRows
      dt.Rows.Add(dr)
     Next
    Case HV.Horizontal
     ' Fixed columns stay in place. Only columns FixedCols to Cols - 1 are sorted.
     For ic = 0 To CKG.Cols - 1 - CKG.FixedCols
      dr = dt.NewRow
      If e.key1sorttype = SortType.ByNumber Then
       Try
        dr(0) = CDec(CKG.ValuesA.ValueString(e.key1, ic + CKG.FixedCols))
       Catch ex As Exception
        dr(1) = EmptyToDbNull(CKG.ValuesA.ValueString(e.key1, ic + CKG.FixedCols))
       End Try
      Else
       dr(1) = EmptyToDbNull(CKG.ValuesA.ValueString(e.key1, ic + CKG.FixedCols))
      End If
      If e.key2 >= 0 Then
       If e.key2sorttype = SortType.ByNumber Then
        Try
         dr(2) = CDec(CKG.ValuesA.ValueString(e.key2, ic + CKG.FixedCols))
        Catch ex As Exception
         dr(3) = EmptyToDbNull(CKG.ValuesA.ValueString(e.key2, ic + CKG.FixedCols))
        End Try
       Else
        dr(3) = EmptyToDbNull(CKG.ValuesA.ValueString(e.key2, ic + CKG.FixedCols))
       End If
      End If
      If e.key3 >= 0 Then
       If e.key3sorttype = SortType.ByNumber Then
        Try
         dr(4) = CDec(CKG.ValuesA.ValueString(e.key3, ic + CKG.FixedCols))
        Catch ex As Exception
         dr(5) = EmptyToDbNull(CKG.ValuesA.ValueString(e.key3, ic + CKG.FixedCols))
        End Try
       Else
        dr(5) = EmptyToDbNull(CKG.ValuesA.ValueString(e.key3, ic + CKG.FixedCols))
       End If
      End If
      dr(6) = ic + CKG.FixedCols
      dt.Rows.Add(dr)
     Next
   End Select

   ' Sorting.
   dv = New DataView(dt)
   sb = New StringBuilder
   ' With key1 below zero the sort string stays empty and the view keeps the original order.
   If e.key1 >= 0 Then
    Select Case e.key1sorttype
     Case SortType.ByNumber
      ' Text column first, then number column. Numeric cells have a null k1s, so they sort
      ' together ahead of text cells in ascending order, and among themselves by k1d. Example,
      ' ascending over "", "10", "9", "abc": "" (both null), 9, 10, "abc". Descending gives "abc",
      ' 10, 9, "".
      sb.Append("k1s ")
      Select Case e.key1order
       Case SortOrder.Ascending
        sb.Append("ASC")
       Case SortOrder.Descending
        sb.Append("DESC")
      End Select
      sb.Append(",")
      sb.Append("k1d ")
      Select Case e.key1order
       Case SortOrder.Ascending
        sb.Append("ASC")
       Case SortOrder.Descending
        sb.Append("DESC")
      End Select
     Case SortType.ByString
      sb.Append("k1s ")
      Select Case e.key1order
       Case SortOrder.Ascending
        sb.Append("ASC")
       Case SortOrder.Descending
        sb.Append("DESC")
      End Select
    End Select
    If e.key2 >= 0 Then
     sb.Append(",")
     Select Case e.key2sorttype
      Case SortType.ByNumber
       sb.Append("k2s ")
       Select Case e.key2order
        Case SortOrder.Ascending
         sb.Append("ASC")
        Case SortOrder.Descending
         sb.Append("DESC")
       End Select
       sb.Append(",")
       sb.Append("k2d ")
       Select Case e.key2order
        Case SortOrder.Ascending
         sb.Append("ASC")
        Case SortOrder.Descending
         sb.Append("DESC")
       End Select
      Case SortType.ByString
       sb.Append("k2s ")
       Select Case e.key2order
        Case SortOrder.Ascending
         sb.Append("ASC")
        Case SortOrder.Descending
         sb.Append("DESC")
       End Select
     End Select
     ' Key 3 is nested inside key 2, so a set key 3 with an unset key 2 is ignored.
     If e.key3 >= 0 Then
      sb.Append(",")
      Select Case e.key3sorttype
       Case SortType.ByNumber
        sb.Append("k3s ")
        Select Case e.key3order
         Case SortOrder.Ascending
          sb.Append("ASC")
         Case SortOrder.Descending
          sb.Append("DESC")
        End Select
        sb.Append(",")
        sb.Append("k3d ")
        Select Case e.key3order
         Case SortOrder.Ascending
          sb.Append("ASC")
         Case SortOrder.Descending
          sb.Append("DESC")
        End Select
       Case SortType.ByString
        sb.Append("k3s ")
        Select Case e.key3order
         Case SortOrder.Ascending
          sb.Append("ASC")
         Case SortOrder.Descending
          sb.Append("DESC")
        End Select
      End Select
     End If
    End If
   End If
   ' Key 2 only breaks ties in key 1, and key 3 only ties in key 2.
   dv.Sort = sb.ToString
   Return dv
  End Function

  ''' <summary>
  ''' Sorting.
  ''' </summary>
  ''' <param name="key1">A key column/row. Range: 0 or positive value</param>
  ''' <param name="key1order">Sorting order for a key column.</param>
  ''' <param name="key1sorttype">Sorting type for a key column.</param>
  ''' <param name="key2">A key column/row. Range: 0 or positive value</param>
  ''' <param name="key2order">Sorting order for a key column.</param>
  ''' <param name="key2sorttype">Sorting type for a key column.</param>
  ''' <param name="key3">A key column/row. Range: 0 or positive value</param>
  ''' <param name="key3order">Sorting order for a key column.</param>
  ''' <param name="key3sorttype">Sorting type for a key column.</param>
  ''' <param name="HV">Sorting direction.</param>
  Private Sub Sort(ByVal key1 As Integer, ByVal key1order As SortOrder, ByVal key1sorttype As SortType _
      , ByVal key2 As Integer, ByVal key2order As SortOrder, ByVal key2sorttype As SortType _
      , ByVal key3 As Integer, ByVal key3order As SortOrder, ByVal key3sorttype As SortType _
      , ByVal HV As HV)

   Dim e As SortEventArgs
   Dim dv As DataView
   Dim dicValue As DictValue
   Dim dicValComment As DictValueString
   Dim dicValExpression As DictValueString
   Dim dicValData As DictValueString
   Dim dicValIcon As DictValueIcon
   Dim dicValCellToolTip As DictValueString
   Dim ir As Integer
   Dim ic As Integer

   e = New SortEventArgs(CKG)

   ' These early exits come before IsSorting is set and raise no BeforeSort event.
   If IsSorting Then
    Exit Sub
   End If
   ' Nothing to sort when every row (or column) is fixed.
   If HV = HV.Vertical AndAlso CKG.Rows = CKG.FixedRows Then
    Exit Sub
   End If
   If HV = HV.Horizontal AndAlso CKG.Cols = CKG.FixedCols Then
    Exit Sub
   End If

   IsSorting = True

   e.key1 = key1
   e.key2 = key2
   e.key3 = key3
   e.key1order = key1order
   e.key2order = key2order
   e.key3order = key3order
   e.key1sorttype = key1sorttype
   e.key2sorttype = key2sorttype
   e.key3sorttype = key3sorttype
   e.HV = HV
   e.CanCancelA = True
   e.CancelA = False

   ' Handlers may set CancelA to stop the sort. The grid is still unchanged at this point.
   CKG.OnBeforeSort(Me, e)

   If e.CancelA Then
    ' Must be cleared here, or every later sort would be refused.
    IsSorting = False
    Exit Sub
   End If

   dv = SortDataView(e)

   ' Temporary storage of values.
   dicValue = New DictValue(CKG)
   dicValComment = New DictValueString(CKG, -1)
   dicValExpression = New DictValueString(CKG, -1)
   dicValData = New DictValueString(CKG, -1)
   dicValIcon = New DictValueIcon(CKG, -1)
   dicValCellToolTip = New DictValueString(CKG, -1)
   ' Copies every cell, fixed ones included, because the write-back below reads the old contents
   ' of cells whose positions have already been overwritten.
   For ir = 0 To CKG.Rows - 1
    For ic = 0 To CKG.Cols - 1
     dicValue.Edit(ir, ic, CKG.DicValue.GetValue(ir, ic))
     dicValComment.Edit(ir, ic, CKG.DicValComment.GetValue(ir, ic))
     dicValExpression.Edit(ir, ic, CKG.DicValExpression.GetValue(ir, ic))
     dicValData.Edit(ir, ic, CKG.DicValData.GetValue(ir, ic))
     dicValIcon.Edit(ir, ic, CKG.DicValIcon.GetValue(ir, ic))
     dicValCellToolTip.Edit(ir, ic, CKG.DicValCellToolTip.GetValue(ir, ic))
    Next
   Next

   ' Deletion of cell values.
   ' Delete cell information.
   Select Case e.HV
    Case HV.Vertical
     ' Clears only the movable rows, across all columns. Fixed rows keep their contents.
     CKG.DicValue.Delete(CKG.FixedRows, 0, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValComment.Delete(CKG.FixedRows, 0, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValExpression.Delete(CKG.FixedRows, 0, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValData.Delete(CKG.FixedRows, 0, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValIcon.Delete(CKG.FixedRows, 0, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValCellToolTip.Delete(CKG.FixedRows, 0, CKG.Rows - 1, CKG.Cols - 1)
    Case HV.Horizontal
     ' Clears only the movable columns, across all rows.
     CKG.DicValue.Delete(0, CKG.FixedCols, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValComment.Delete(0, CKG.FixedCols, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValExpression.Delete(0, CKG.FixedCols, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValData.Delete(0, CKG.FixedCols, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValIcon.Delete(0, CKG.FixedCols, CKG.Rows - 1, CKG.Cols - 1)
     CKG.DicValCellToolTip.Delete(0, CKG.FixedCols, CKG.Rows - 1, CKG.Cols - 1)
   End Select

   ' Assign values to the cells.
   Select Case e.HV
    Case HV.Vertical
     For ir = 0 To dv.Count - 1
      For ic = 0 To CKG.Cols - 1
       ' Row ir of the view names the source row. Every column of that row moves with it, fixed
       ' columns included, so row headers follow their data.
       CKG.DicValue.Edit(ir + CKG.FixedRows, ic, dicValue.GetValue(CInt(dv(ir)(6)), ic))
       CKG.DicValComment.Edit(ir + CKG.FixedRows, ic, dicValComment.GetValue(CInt(dv(ir)(6)), ic))
       CKG.DicValExpression.Edit(ir + CKG.FixedRows, ic, dicValExpression.GetValue(CInt(dv(ir)(6)), ic))
       CKG.DicValData.Edit(ir + CKG.FixedRows, ic, dicValData.GetValue(CInt(dv(ir)(6)), ic))
       CKG.DicValIcon.Edit(ir + CKG.FixedRows, ic, dicValIcon.GetValue(CInt(dv(ir)(6)), ic))
       CKG.DicValCellToolTip.Edit(ir + CKG.FixedRows, ic, dicValCellToolTip.GetValue(CInt(dv(ir)(6)), ic))
      Next
     Next
    Case HV.Horizontal
     For ic = 0 To dv.Count - 1
      For ir = 0 To CKG.Rows - 1
       ' Every row of the source column moves with it, header rows included.
       CKG.DicValue.Edit(ir, ic + CKG.FixedCols, dicValue.GetValue(ir, CInt(dv(ic)(6))))
       CKG.DicValComment.Edit(ir, ic + CKG.FixedCols, dicValComment.GetValue(ir, CInt(dv(ic)(6))))
       CKG.DicValExpression.Edit(ir, ic + CKG.FixedCols, dicValExpression.GetValue(ir, CInt(dv(ic)(6))))
       CKG.DicValData.Edit(ir, ic + CKG.FixedCols, dicValData.GetValue(ir, CInt(dv(ic)(6))))
       CKG.DicValIcon.Edit(ir, ic + CKG.FixedCols, dicValIcon.GetValue(ir, CInt(dv(ic)(6))))
       CKG.DicValCellToolTip.Edit(ir, ic + CKG.FixedCols, dicValCellToolTip.GetValue(ir, CInt(dv(ic)(6))))
      Next
     Next
   End Select

   dicValue = Nothing
   dicValComment = Nothing
   dicValExpression = Nothing
   dicValData = Nothing
   dicValIcon = Nothing
   dicValCellToolTip = Nothing
   dv.Dispose()

   CKG.Cursor = Cursors.Default
   CKG.DrawingA.Draw()

   ' Lets the redraw show. Input pumped here meets IsSorting still set, so a header click during
   ' it does not start another sort.
   Application.DoEvents()

   IsSorting = False

   ' The sort is already done, so AfterSort cannot be cancelled.
   e.CanCancelA = False
   e.CancelA = False
   CKG.OnAfterSort(Me, e)
  End Sub

#Region "SortByMouse"
  Private SortByMouseA As SortByMouseMethods

  ''' <summary>
  ''' Sorting method by mouse.
  ''' </summary>
  Public Property SortByMouse() As SortByMouseMethods
   Get
    Return SortByMouseA
   End Get
   Set(ByVal value As SortByMouseMethods)
    SortByMouseA = value
   End Set
  End Property
#End Region

#Region "SortTypeByMouse"
  Private SortTypeByMouseA As SortType
  ''' <summary>
  ''' Sorting type when sorting by mouse.
  ''' </summary>
  Public Property SortTypeByMouse() As SortType
   Get
    Return SortTypeByMouseA
   End Get
   Set(ByVal value As SortType)
    SortTypeByMouseA = value
   End Set
  End Property
#End Region

#Region "UseLastOrder"
  Private UseLastOrderA As Boolean
  ''' <summary>
  ''' Whether or not to use the last sort order for sorting.
  ''' </summary>
  Public Property UseLastOrder() As Boolean
   Get
    Return UseLastOrderA
   End Get
   Set(ByVal value As Boolean)
    UseLastOrderA = value
   End Set
  End Property
#End Region

#Region "LastSort"
  Friend Structure LastSort
   Friend Key As Integer
   Friend SortOrder As SortOrder
  End Structure
  ''' <summary>
  ''' Sort history for mouse sorting. Index 0 is the primary key, 1 and 2 the earlier ones, and Key
  ''' -1 marks an empty slot.
  ''' </summary>
  Private LastSorts(2) As LastSort

  Private Enum HVLastSort
   Horizontal = 0
   Vertical = 1
   None = 9
  End Enum
  ''' <summary>
  ''' Which direction the history belongs to. It stays None until the first header click.
  ''' </summary>
  Private LastSortHV As HVLastSort = HVLastSort.None

  ''' <summary>
  ''' Empties the history, so the next header click starts a fresh ascending sort on that key alone.
  ''' </summary>
  Public Sub LastSortClear()
   LastSorts(0).Key = -1
   LastSorts(0).SortOrder = SortOrder.Descending

   LastSorts(1).Key = -1
   LastSorts(1).SortOrder = SortOrder.Descending

   LastSorts(2).Key = -1
   LastSorts(2).SortOrder = SortOrder.Descending
   LastSortHV = HVLastSort.None
  End Sub
#End Region

#Region "MouseDown"
  Private memIconA As Icon = Nothing
  Private memIconSizeA As IconSizes
  ''' <summary>
  ''' Row and column of the header cell whose icon was replaced by a sort arrow. memIconA and
  ''' memIconSizeA hold what to put back there.
  ''' </summary>
  Private memIconRC(1) As Integer
  Private memIconSet As Boolean

  Friend Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
   ' Puts back the icon that the last click replaced with an arrow before anything else, so at
   ' most one header shows an arrow.
   ReIcon()
   If e.Button = MouseButtons.Left Then
    ' Only a click with the default cursor sorts.
    If CKG.Cursor = Cursors.Default Then
     ' Click Column Title.
     If CKG.MouseA.Row < CKG.DicGrid.FixedRows Then
      If SortByMouseA = SortByMouseMethods.Vertical OrElse SortByMouseA = SortByMouseMethods.Both Then
       If Me.CKG.MouseA.Row < 0 Then
        Exit Sub
       End If
       ' A click on the corner cell does not sort, it only redraws.
       If CKG.MouseA.Col < CKG.DicGrid.FixedCols Then
        CKG.DrawingA.Draw()
        Exit Sub
       End If
       ' Switching from row sorting to column sorting drops the old keys, which were row indexes.
       If LastSortHV <> HVLastSort.Vertical Then
        LastSortClear()
       End If

       ' Clicking the current primary key flips its order. Clicking another key pushes the history
       ' down and makes the new key primary and ascending. Example: clicking columns 3, 5, 2 sorts
       ' by 2, then 5, then 3, all ascending. Clicking 2 again makes it descending.
       If LastSorts(0).Key = CKG.MouseA.Col Then
        If LastSorts(0).SortOrder = SortOrder.Ascending Then
         LastSorts(0).SortOrder = SortOrder.Descending
        Else
         LastSorts(0).SortOrder = SortOrder.Ascending
        End If
       Else
        LastSorts(2) = LastSorts(1)
        LastSorts(1) = LastSorts(0)
        LastSorts(0).Key = CKG.MouseA.Col
        LastSorts(0).SortOrder = SortOrder.Ascending
       End If

       ' Without UseLastOrder, only the clicked key is used.
       If UseLastOrderA = False Then
        LastSorts(1).Key = -1
        LastSorts(1).SortOrder = SortOrder.Descending
        LastSorts(2).Key = -1
        LastSorts(2).SortOrder = SortOrder.Descending
       End If

       ' The arrow goes in row 0 of the clicked column, whichever fixed row was clicked.
       memIconRC(0) = 0
       memIconRC(1) = LastSorts(0).Key
       memIconA = CKG.ValuesA.Icon(0, LastSorts(0).Key)
       memIconSizeA = CKG.Cell(0, LastSorts(0).Key).IconSize
       memIconSet = True
       CKG.DicIconSize.Edit(0, LastSorts(0).Key, CellKind.Cell, IconSizes.FixOriginSize)
       If LastSorts(0).SortOrder = SortOrder.Ascending Then
        CKG.ValuesA.Icon(0, LastSorts(0).Key) = My.Resources.Resources.ARWUP
       Else
        CKG.ValuesA.Icon(0, LastSorts(0).Key) = My.Resources.Resources.ARWDN
       End If

       ' SortTypeByMouse applies to all three keys.
       Me.Sort(LastSorts(0).Key, LastSorts(0).SortOrder, SortTypeByMouseA _
           , LastSorts(1).Key, LastSorts(1).SortOrder, SortTypeByMouseA _
           , LastSorts(2).Key, LastSorts(2).SortOrder, SortTypeByMouseA _
           , HV.Vertical)
       ' Set after the sort, so the next click compares against the direction just used.
       LastSortHV = HVLastSort.Vertical
       Exit Sub
      End If
     End If

     ' Click Row Title.
     If CKG.MouseA.Col < CKG.DicGrid.FixedCols Then
      If SortByMouseA = SortByMouseMethods.Horizontal OrElse SortByMouseA = SortByMouseMethods.Both Then
       If CKG.MouseA.Col < 0 Then
        Exit Sub
       End If
       If CKG.MouseA.Row < CKG.DicGrid.FixedRows Then
        CKG.DrawingA.Draw()
        Exit Sub
       End If
       ' Switching from column sorting to row sorting drops the old keys, which were column
       ' indexes.
       If LastSortHV <> HVLastSort.Horizontal Then
        LastSortClear()
       End If

       If LastSorts(0).Key = CKG.MouseA.Row Then
        If LastSorts(0).SortOrder = SortOrder.Ascending Then
         LastSorts(0).SortOrder = SortOrder.Descending
        Else
         LastSorts(0).SortOrder = SortOrder.Ascending
        End If
       Else
        LastSorts(2) = LastSorts(1)
        LastSorts(1) = LastSorts(0)
        LastSorts(0).Key = CKG.MouseA.Row
        LastSorts(0).SortOrder = SortOrder.Ascending
       End If

       If UseLastOrderA = False Then
        LastSorts(1).Key = -1
        LastSorts(1).SortOrder = SortOrder.Descending
        LastSorts(2).Key = -1
        LastSorts(2).SortOrder = SortOrder.Descending
       End If

       ' The arrow goes in column 0 of the clicked row.
       memIconRC(1) = 0
       memIconRC(0) = LastSorts(0).Key
       memIconA = CKG.ValuesA.Icon(LastSorts(0).Key, 0)
       memIconSizeA = CKG.Cell(LastSorts(0).Key, 0).IconSize
       memIconSet = True
       If LastSorts(0).SortOrder = SortOrder.Ascending Then
        ' A left arrow means ascending and a right arrow means descending.
        CKG.ValuesA.Icon(LastSorts(0).Key, 0) = My.Resources.Resources.ARWL
       Else
        CKG.ValuesA.Icon(LastSorts(0).Key, 0) = My.Resources.Resources.ARWR
       End If
       CKG.DicIconSize.Edit(LastSorts(0).Key, 0, CellKind.Cell, IconSizes.FixOriginSize)

       Me.Sort(LastSorts(0).Key, LastSorts(0).SortOrder, SortTypeByMouseA _
           , LastSorts(1).Key, LastSorts(1).SortOrder, SortTypeByMouseA _
           , LastSorts(2).Key, LastSorts(2).SortOrder, SortTypeByMouseA _
           , HV.Horizontal)
       LastSortHV = HVLastSort.Horizontal
      End If
     End If
    End If
   End If
  End Sub

  Private Sub ReIcon()
   If Not memIconSet Then
    Exit Sub
   End If
   ' Any exception from the restore is caught and ignored, so MouseDown always goes on.
   Try
    CKG.ValuesA.Icon(memIconRC(0), memIconRC(1)) = memIconA
    CKG.DicIconSize.Edit(memIconRC(0), memIconRC(1), CellKind.Cell, CInt(memIconSizeA))
   Catch ex As Exception
   End Try

   memIconA = Nothing
   memIconSet = False
  End Sub
#End Region

  ''' <summary>
  ''' Initialization
  ''' </summary>
  Public Sub New(ByVal RaltaLiaA As RaltaLia)
   CKG = RaltaLiaA
  End Sub
 End Class

End Namespace
