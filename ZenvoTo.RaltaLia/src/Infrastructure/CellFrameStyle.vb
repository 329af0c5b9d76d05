' Reads and writes the border color, width and compound-line pattern for one side of a default
' cell, a row, a column or a rectangle of cells. All values live in per-side dictionaries on the
' RaltaLia instance given to the constructor. Other code in the assembly sets PositionA, CellTypeA
' and the Row1/Col1/Row2/Col2 range before using Color, Width or CompoundArray; getters read only
' the first row and column, while setters walk the whole range. A border shared by two neighbours
' is stored once: the top of row r above zero is the bottom of row r minus one, and the left of
' column c above zero is the right of column c minus one. For single cells the setters also
' consult the merge dictionary so that a merged block's outer edges are written along its full
' span.
Imports [Enum] = ZenvoTo.RaltaLia.Enumerations
Imports ZenvoTo.RaltaLia.Enumerations

Namespace Infrastructure

''' <summary>
''' Indicates the frame style of a cell range.
''' </summary>
Public Class CellFrameStyle

    ' ZenvoTo.RaltaLia.RaltaLia
    Private CKG as RaltaLia
    ' Position
    Friend PositionA as Position
    ' Cell type
    Friend CellTypeA as CellKind
    ' Row (from)
    Friend Row1 as Integer
    ' Column (from)
    Friend Col1 as Integer
    ' Row (to)
    Friend Row2 as Integer
    ' Column (to)
    Friend Col2 as Integer

    ' loop rows
    private LoopR as Integer
    ' loop columns
    private LoopC as Integer
    ' Merge
    Private MergeA as MergeInfo
    ' loop merge rows
    Private LoopMR as Integer
    ' loop merge cols
    private LoopMC as Integer


    ''' <summary>
    ''' Copies properties from a source instance to the specified destination instance.
    ''' </summary>
    ''' <param name="destinationCellFrameStyle">The instance to be copied to.</param>
    Public Sub CopyTo(destinationCellFrameStyle as CellFrameStyle)
        ' Copies through the public properties rather than through the dictionaries. Values are
        ' read with this instance's PositionA, CellTypeA, Row1 and Col1, and written across the
        ' destination's own position, kind and range, including its merge handling. If this
        ' instance's PositionA is All, the Color getter throws before anything is written to the
        ' destination.
        with destinationCellFrameStyle
            ' Color is copied first and each property is set separately. If a later getter throws,
            ' for example on an unrecognised CellTypeA in Width, the destination keeps the new
            ' color but its old width and compound pattern.
            .Color = Color
            .Width = Width
            ' The array from this instance's getter goes straight to the destination's setter. No
            ' copy is made at this point, and the setter hands the same argument to every Edit
            ' call it makes.
            .CompoundArray = CompoundArray
        end with
    End Sub


    ''' <summary>
    ''' Color of the cell range.
    ''' </summary>
    Public Property Color() as  System.Drawing.Color
        Get
            ' border position
            ' cell type
            Select case CellTypeA
            ' DefaultCell reads use Row1 and Col1 with no neighbour adjustment, since the setter
            ' below writes each side together with its opposite. If CellTypeA or PositionA matches
            ' none of these cases, the getter reaches End Get and Visual Basic returns the default
            ' Color value, whereas Width throws in the same situation.
            Case CellKind.DefaultCell
                Select Case PositionA
                Case Position.Top
                    return CKG.DicFrameTopColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.Left
                    return CKG.DicFrameLeftColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.Right
                    return CKG.DicFrameRightColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    return CKG.DicFrameBottomColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    ' All names four sides at once and has no single value to return. Reading it
                    ' throws InvalidOperationException with the resource string Err046, in every
                    ' kind and in all three getters; only the setters accept All.
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                End Select
            ' For a row, the top edge of row 0 is kept in the top dictionary, while the top of any
            ' later row is the bottom edge of the row above. Example: with Row1 = 3, Top reads
            ' DicFrameBottomColor at (2, Col1), the key the Row and Cell setters write for that
            ' edge.
            Case CellKind.Row
                Select Case PositionA
                Case Position.Top
                    If Row1 = 0 Then
                        return CKG.DicFrameTopColor.GetValue(Row1, Col1, CellTypeA)
                    Else
                        return CKG.DicFrameBottomColor.GetValue(Row1 - 1, Col1, CellTypeA)
                    End If
                ' Left and Right both read the left dictionary. The Row setter writes the left and
                ' right dictionaries together for each row, so either side returns the value last
                ' set for that row.
                Case Position.Left, Position.Right
                    return CKG.DicFrameLeftColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    return CKG.DicFrameBottomColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                End Select
            ' For a column, Top and Bottom both read the top dictionary; the Column setter stores
            ' those two sides together for every column it visits.
            Case CellKind.Column
                Select Case PositionA
                Case Position.Top, Position.Bottom
                    return CKG.DicFrameTopColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.Left
                    ' Column 0 has no neighbour on its left, so its left edge is kept on the
                    ' column itself. For column c above zero, the left edge is the right edge of
                    ' column c minus one. Example: Col1 = 4 reads DicFrameRightColor at (Row1, 3).
                    If Col1 = 0 Then
                        return CKG.DicFrameLeftColor.GetValue(Row1, Col1, CellTypeA)
                    Else
                        return CKG.DicFrameRightColor.GetValue(Row1, Col1 - 1, CellTypeA)
                    End If
                Case Position.Right
                    return CKG.DicFrameRightColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                End Select
            ' A single cell combines both shared-edge rules: its top comes from the cell above and
            ' its left from the cell to its left, except on row 0 or column 0. Example: cell (2,
            ' 5) reads Top from the bottom of (1, 5) and Left from the right of (2, 4). Reads
            ' ignore merge information entirely.
            Case CellKind.Cell
                Select Case PositionA
                Case Position.Top
                    If Row1 = 0 Then
                        return CKG.DicFrameTopColor.GetValue(Row1, Col1, CellTypeA)
                    Else
                        return CKG.DicFrameBottomColor.GetValue(Row1 - 1, Col1, CellTypeA)
                    End If
                Case Position.Left
                    If Col1 = 0 Then
                        return CKG.DicFrameLeftColor.GetValue(Row1, Col1, CellTypeA)
                    Else
                        return CKG.DicFrameRightColor.GetValue(Row1, Col1 - 1, CellTypeA)
                    End If
                Case Position.Right
                    return CKG.DicFrameRightColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    return CKG.DicFrameBottomColor.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                End Select
            End Select
        End Get
        Set( ByVal Value as  System.Drawing.Color)
        ' border position
        ' cell type
        Select Case CellTypeA
        ' Default writes set the named side together with its opposite at (Row1, Col1). Through
        ' this setter the default's top and bottom move together, as do its left and right, and
        ' All writes all four.
        Case CellKind.DefaultCell
            Select Case PositionA
            Case Position.Top
                CKG.DicFrameTopColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameBottomColor.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Left
                CKG.DicFrameLeftColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameRightColor.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Right
                CKG.DicFrameRightColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameLeftColor.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Bottom
                CKG.DicFrameBottomColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameTopColor.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.All
                CKG.DicFrameTopColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameLeftColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameRightColor.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameBottomColor.Edit(Row1, Col1, CellTypeA, Value)
            End Select
        ' Row writes walk Row1 through Row2 inclusive but touch only column Col1. If Row2 is below
        ' Row1, the For loop runs zero times and nothing is stored.
        Case CellKind.Row
            ' loop rows
            For LoopR = Row1 To Row2
                Select Case PositionA
                Case Position.Top
                    ' Row 0 has no row above, so its top goes to the top dictionary. Every other
                    ' row's top is written as the bottom of the previous row, which is where the
                    ' getters look for it. Example: Row1 = 2, Row2 = 4 with Top writes the bottoms
                    ' of rows 1, 2 and 3.
                    If LoopR = 0 Then
                        CKG.DicFrameTopColor.Edit(LoopR, Col1, CellTypeA, Value)
                    Else
                        CKG.DicFrameBottomColor.Edit(LoopR - 1, Col1, CellTypeA, Value)
                    End If
                ' Both dictionaries are written for each row, which keeps the getter's read of the
                ' left dictionary correct whichever of Left or Right was set.
                Case Position.Left, Position.Right
                    CKG.DicFrameLeftColor.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameRightColor.Edit(LoopR, Col1, CellTypeA, Value)
                Case Position.Bottom
                    CKG.DicFrameBottomColor.Edit(LoopR, Col1, CellTypeA, Value)
                ' All writes the left, right and bottom of each row, plus the top through the
                ' shared-edge rule. When Row1 is above zero, the bottom of row Row1 minus one,
                ' outside the range, is written as well.
                Case Position.All
                    CKG.DicFrameLeftColor.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameRightColor.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameBottomColor.Edit(LoopR, Col1, CellTypeA, Value)
                    If LoopR = 0 Then
                        CKG.DicFrameTopColor.Edit(LoopR, Col1, CellTypeA, Value)
                    Else
                        CKG.DicFrameBottomColor.Edit(LoopR - 1, Col1, CellTypeA, Value)
                    End If
                End Select
            Next

        ' Column writes walk Col1 through Col2 inclusive at row Row1 only. Top and Bottom are
        ' stored in both dictionaries for each column, matching the getter, which reads the top
        ' dictionary.
        Case CellKind.Column
            ' loop columns
            For LoopC = Col1 To Col2
                Select Case PositionA
                Case Position.Top, Position.Bottom
                    CKG.DicFrameTopColor.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameBottomColor.Edit(Row1, LoopC, CellTypeA, Value)
                Case Position.Left
                    ' Example for Left with Col1 = 3 and Col2 = 5: the right edges of columns 2, 3
                    ' and 4 are written. Only column 0 ever stores its left edge in the left
                    ' dictionary.
                    If LoopC = 0 Then
                        CKG.DicFrameLeftColor.Edit(Row1, LoopC, CellTypeA, Value)
                    Else
                        CKG.DicFrameRightColor.Edit(Row1, LoopC - 1, CellTypeA, Value)
                    End If
                Case Position.Right
                    CKG.DicFrameRightColor.Edit(Row1, LoopC, CellTypeA, Value)
                ' All writes the top, bottom and right of each column, and its left through the
                ' shared-edge rule. When Col1 is above zero, this also writes the right edge of
                ' column Col1 minus one.
                Case Position.All
                    CKG.DicFrameTopColor.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameBottomColor.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameRightColor.Edit(Row1, LoopC, CellTypeA, Value)
                    If LoopC = 0 Then
                        CKG.DicFrameLeftColor.Edit(Row1, LoopC, CellTypeA, Value)
                    Else
                        CKG.DicFrameRightColor.Edit(Row1, LoopC - 1, CellTypeA, Value)
                    End If
                End Select
            Next

        ' Single cells are visited row by row, then column by column, over the inclusive
        ' rectangle. A rectangle with Row2 below Row1 or Col2 below Col1 writes nothing, because
        ' the While conditions fail at once.
        Case CellKind.Cell
            ' loop rows
            LoopR = Row1
            ' The counters are advanced only by the explicit increments at the end of each loop
            ' body. Moving them inside a Case branch would leave other positions looping forever.
            While LoopR <= Row2
                ' loop columns
                LoopC = Col1
                While LoopC <= Col2
                    ' "get merge information (old/new value)"
                    MergeA = CKG.DicMerge.GetValue(LoopR, LoopC)
                    Select Case PositionA
                    Case Position.Top
                        ' For a merged block, the top edge is written across every column it
                        ' spans. Example: a block at (3, 2) with MergeRight = 2 writes the bottoms
                        ' of (2, 2), (2, 3) and (2, 4). The write after the If then stores the
                        ' same value again at (2, 2).
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                If LoopR = 0 Then
                                    CKG.DicFrameTopColor.Edit(LoopR, LoopMC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameBottomColor.Edit(LoopR - 1, LoopMC, CellTypeA, Value)
                                End If
                            Next
                        End If
                        If LoopR = 0 Then
                            CKG.DicFrameTopColor.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameBottomColor.Edit(LoopR - 1, LoopC, CellTypeA, Value)
                        End If
                    ' The left edge of a merged block runs down rows LoopR to LoopR + MergeDown on
                    ' the block's first column. It uses the right edge of column LoopC minus one,
                    ' except when LoopC is 0.
                    Case Position.Left
                        If MergeA.IsMerge() Then
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                If LoopC = 0 Then
                                    CKG.DicFrameLeftColor.Edit(LoopMR, LoopC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameRightColor.Edit(LoopMR, LoopC - 1, CellTypeA, Value)
                                End If
                            Next
                        End If
                        If LoopC = 0 Then
                            CKG.DicFrameLeftColor.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameRightColor.Edit(LoopR, LoopC - 1, CellTypeA, Value)
                        End If
                    Case Position.Right
                        ' The right edge of a merged block is written at its last column, LoopC +
                        ' MergeRight, for each row it spans. Example: a block at (0, 4) with
                        ' MergeRight = 1 and MergeDown = 2 writes the right edges of (0, 5), (1,
                        ' 5) and (2, 5). The line after the If also writes the anchor cell's own
                        ' right edge at (0, 4).
                        If MergeA.IsMerge() Then
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                CKG.DicFrameRightColor.Edit(LoopMR, LoopC + MergeA.MergeRight, CellTypeA, Value)
                            Next
                        End If
                        CKG.DicFrameRightColor.Edit(LoopR, LoopC, CellTypeA, Value)
                    Case Position.Bottom
                        ' The bottom of a merged block is written on its last row, LoopR +
                        ' MergeDown, across every spanned column, and the anchor cell's own bottom
                        ' is then written too.
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                CKG.DicFrameBottomColor.Edit(LoopR + MergeA.MergeDown, LoopMC, CellTypeA, Value)
                            Next
                        End If
                        CKG.DicFrameBottomColor.Edit(LoopR, LoopC, CellTypeA, Value)
                    Case Position.All
                        ' All on a merged block first writes the top and bottom edges across its
                        ' columns, then the left and right edges down its rows. Example: a block
                        ' at (1, 1) with MergeRight = 1 and MergeDown = 1 writes tops as the
                        ' bottoms of (0, 1) and (0, 2), bottoms at (2, 1) and (2, 2), lefts as the
                        ' rights of (1, 0) and (2, 0), and rights at (1, 2) and (2, 2).
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                If LoopR = 0 Then
                                    CKG.DicFrameTopColor.Edit(LoopR, LoopMC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameBottomColor.Edit(LoopR - 1, LoopMC, CellTypeA, Value)
                                End If
                                ' checking the merge information, corrected on 2006-03-10
                                CKG.DicFrameBottomColor.Edit(LoopR + MergeA.MergeDown, LoopMC, CellTypeA, Value)
                            Next
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                If LoopC = 0 Then
                                    CKG.DicFrameLeftColor.Edit(LoopMR, LoopC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameRightColor.Edit(LoopMR, LoopC - 1, CellTypeA, Value)
                                End If
                                ' checking the merge information, corrected on 2006-03-10
                                CKG.DicFrameRightColor.Edit(LoopMR, LoopC + MergeA.MergeRight, CellTypeA, Value)
                            Next
                        End If
                        ' After any merge handling, the anchor cell's own four sides are written,
                        ' using the shared-edge rule for top and left. An unmerged cell gets its
                        ' whole frame from these four steps alone.
                        If LoopR = 0 Then
                            CKG.DicFrameTopColor.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameBottomColor.Edit(LoopR - 1, LoopC, CellTypeA, Value)
                        End If
                        If LoopC = 0 Then
                            CKG.DicFrameLeftColor.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameRightColor.Edit(LoopR, LoopC - 1, CellTypeA, Value)
                        End If
                        CKG.DicFrameRightColor.Edit(LoopR, LoopC, CellTypeA, Value)
                        CKG.DicFrameBottomColor.Edit(LoopR, LoopC, CellTypeA, Value)
                    End Select
                    ' increment loop index
                    LoopC += 1
                End While
                ' increment loop index
                LoopR += 1
            End While
        End Select
        End Set
    End Property


    ''' <summary>
    ''' Width of the cell range.
    ''' </summary>
    Public Property Width() as  Integer
        Get
            ' border position
            ' cell type
            Select Case CellTypeA
            ' Width routes each kind and position to the same dictionary keys as Color. Unlike
            ' Color, every Select here has a Case Else that throws, so an unrecognised CellTypeA
            ' or PositionA fails instead of returning a default.
            Case CellKind.DefaultCell
                Select Case PositionA
                Case Position.Top
                    return CKG.DicFrameTopWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.Left
                    return CKG.DicFrameLeftWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.Right
                    return CKG.DicFrameRightWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    return CKG.DicFrameBottomWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                ' This branch catches PositionA values other than the five named sides. Its
                ' message is a fixed English string rather than a resource lookup like Err046.
                Case else
                    throw new InvalidOperationException( _
                        "An unexpected error has occured." _
                    )
                End Select
            Case CellKind.Row
                Select Case PositionA
                Case Position.Top
                    If Row1 = 0 Then
                        return CKG.DicFrameTopWidth.GetValue(Row1, Col1, CellTypeA)
                    Else
                        ' Same shared-edge key as the Color getter. Example: Row1 = 1 reads
                        ' DicFrameBottomWidth at (0, Col1).
                        return CKG.DicFrameBottomWidth.GetValue(Row1 - 1, Col1, CellTypeA)
                    End If
                Case Position.Left, Position.Right
                    return CKG.DicFrameLeftWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    return CKG.DicFrameBottomWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                Case else
                    throw new InvalidOperationException( _
                        "An unexpected error has occured." _
                    )
                End Select
            Case CellKind.Column
                Select Case PositionA
                Case Position.Top, Position.Bottom
                    return CKG.DicFrameTopWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.Left
                    If Col1 = 0 Then
                        return CKG.DicFrameLeftWidth.GetValue(Row1, Col1, CellTypeA)
                    Else
                        ' Example: Col1 = 2 reads DicFrameRightWidth at (Row1, 1), the key the
                        ' Column setter writes when Left is set for column 2.
                        return CKG.DicFrameRightWidth.GetValue(Row1, Col1 - 1, CellTypeA)
                    End If
                Case Position.Right
                    return CKG.DicFrameRightWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                Case else
                    throw new InvalidOperationException( _
                        "An unexpected error has occured." _
                    )
                End Select
            Case CellKind.Cell
                Select Case PositionA
                Case Position.Top
                    If Row1 = 0 Then
                        return CKG.DicFrameTopWidth.GetValue(Row1, Col1, CellTypeA)
                    Else
                        ' For a cell below row 0, Top reads the bottom width of the cell directly
                        ' above it in the same column.
                        return CKG.DicFrameBottomWidth.GetValue(Row1 - 1, Col1, CellTypeA)
                    End If
                Case Position.Left
                    If Col1 = 0 Then
                        return CKG.DicFrameLeftWidth.GetValue(Row1, Col1, CellTypeA)
                    Else
                        return CKG.DicFrameRightWidth.GetValue(Row1, Col1 - 1, CellTypeA)
                    End If
                Case Position.Right
                    return CKG.DicFrameRightWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    return CKG.DicFrameBottomWidth.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                Case else
                    throw new InvalidOperationException( _
                        "An unexpected error has occured." _
                    )
                End Select
            ' This branch catches CellTypeA values other than the four kinds handled above.
            Case else
                throw new InvalidOperationException( _
                    "An unexpected error has occured." _
                )
            End Select
        End Get
        Set( ByVal Value as  Integer)
        ' check
        If Value < 0 Then Value = 0
        ' border position
        ' cell type
        Select Case CellTypeA
        ' Value has already been clamped, so negative widths reach the dictionaries as 0. For
        ' example, setting Width to -3 stores 0 on every edge written below, while 0 and positive
        ' values pass through unchanged.
        Case CellKind.DefaultCell
            Select Case PositionA
            Case Position.Top
                CKG.DicFrameTopWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameBottomWidth.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Left
                CKG.DicFrameLeftWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameRightWidth.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Right
                CKG.DicFrameRightWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameLeftWidth.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Bottom
                CKG.DicFrameBottomWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameTopWidth.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.All
                CKG.DicFrameTopWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameLeftWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameRightWidth.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameBottomWidth.Edit(Row1, Col1, CellTypeA, Value)
            End Select
        ' Same row walk as Color, only at column Col1, storing the clamped width through the same
        ' shared-edge rule for Top.
        Case CellKind.Row
            ' loop rows
            For LoopR = Row1 To Row2
                Select Case PositionA
                Case Position.Top
                    If LoopR = 0 Then
                        CKG.DicFrameTopWidth.Edit(LoopR, Col1, CellTypeA, Value)
                    Else
                        CKG.DicFrameBottomWidth.Edit(LoopR - 1, Col1, CellTypeA, Value)
                    End If
                Case Position.Left, Position.Right
                    CKG.DicFrameLeftWidth.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameRightWidth.Edit(LoopR, Col1, CellTypeA, Value)
                Case Position.Bottom
                    CKG.DicFrameBottomWidth.Edit(LoopR, Col1, CellTypeA, Value)
                Case Position.All
                    CKG.DicFrameLeftWidth.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameRightWidth.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameBottomWidth.Edit(LoopR, Col1, CellTypeA, Value)
                    If LoopR = 0 Then
                        CKG.DicFrameTopWidth.Edit(LoopR, Col1, CellTypeA, Value)
                    Else
                        CKG.DicFrameBottomWidth.Edit(LoopR - 1, Col1, CellTypeA, Value)
                    End If
                End Select
            Next
        ' Same column walk as Color, only at row Row1. Top and Bottom are written to both
        ' dictionaries so the getter's read of the top dictionary matches.
        Case CellKind.Column
            ' loop columns
            For LoopC = Col1 To Col2
                Select Case PositionA
                Case Position.Top, Position.Bottom
                    CKG.DicFrameTopWidth.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameBottomWidth.Edit(Row1, LoopC, CellTypeA, Value)
                Case Position.Left
                    If LoopC = 0 Then
                        CKG.DicFrameLeftWidth.Edit(Row1, LoopC, CellTypeA, Value)
                    Else
                        CKG.DicFrameRightWidth.Edit(Row1, LoopC - 1, CellTypeA, Value)
                    End If
                Case Position.Right
                    CKG.DicFrameRightWidth.Edit(Row1, LoopC, CellTypeA, Value)
                Case Position.All
                    CKG.DicFrameTopWidth.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameBottomWidth.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameRightWidth.Edit(Row1, LoopC, CellTypeA, Value)
                    If LoopC = 0 Then
                        CKG.DicFrameLeftWidth.Edit(Row1, LoopC, CellTypeA, Value)
                    Else
                        CKG.DicFrameRightWidth.Edit(Row1, LoopC - 1, CellTypeA, Value)
                    End If
                End Select
            Next
        ' This branch mirrors Color's Cell branch edge by edge. A change to which key a merged or
        ' shared edge uses must be made in all three properties; otherwise color, width and
        ' pattern end up on different cells and the getters read mismatched frames.
        Case CellKind.Cell
            ' loop rows
            LoopR = Row1
            While LoopR <= Row2
                ' loop columns
                LoopC = Col1
                While LoopC <= Col2
                    ' "get merge information (old/new value)"
                    MergeA = CKG.DicMerge.GetValue(LoopR, LoopC)
                    Select Case PositionA
                    Case Position.Top
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                If LoopR = 0 Then
                                    CKG.DicFrameTopWidth.Edit(LoopR, LoopMC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameBottomWidth.Edit(LoopR - 1, LoopMC, CellTypeA, Value)
                                End If
                            Next
                        End If
                        If LoopR = 0 Then
                            CKG.DicFrameTopWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameBottomWidth.Edit(LoopR - 1, LoopC, CellTypeA, Value)
                        End If
                    Case Position.Left
                        If MergeA.IsMerge() Then
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                If LoopC = 0 Then
                                    CKG.DicFrameLeftWidth.Edit(LoopMR, LoopC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameRightWidth.Edit(LoopMR, LoopC - 1, CellTypeA, Value)
                                End If
                            Next
                        End If
                        If LoopC = 0 Then
                            CKG.DicFrameLeftWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameRightWidth.Edit(LoopR, LoopC - 1, CellTypeA, Value)
                        End If
                    Case Position.Right
                        If MergeA.IsMerge() Then
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                CKG.DicFrameRightWidth.Edit(LoopMR, LoopC + MergeA.MergeRight, CellTypeA, Value)
                            Next
                        End If
                        CKG.DicFrameRightWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                    Case Position.Bottom
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                ' Example: a block at (5, 0) with MergeDown = 2 and MergeRight = 0
                                ' writes the bottom width of (7, 0). The line after the If then
                                ' also writes the bottom of (5, 0).
                                CKG.DicFrameBottomWidth.Edit(LoopR + MergeA.MergeDown, LoopMC, CellTypeA, Value)
                            Next
                        End If
                        CKG.DicFrameBottomWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                    Case Position.All
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                If LoopR = 0 Then
                                    CKG.DicFrameTopWidth.Edit(LoopR, LoopMC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameBottomWidth.Edit(LoopR - 1, LoopMC, CellTypeA, Value)
                                End If
                                ' checking the merge information, corrected on 2006-03-10
                                CKG.DicFrameBottomWidth.Edit(LoopR + MergeA.MergeDown, LoopMC, CellTypeA, Value)
                            Next
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                If LoopC = 0 Then
                                    CKG.DicFrameLeftWidth.Edit(LoopMR, LoopC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameRightWidth.Edit(LoopMR, LoopC - 1, CellTypeA, Value)
                                End If
                                ' checking the merge information, corrected on 2006-03-10
                                CKG.DicFrameRightWidth.Edit(LoopMR, LoopC + MergeA.MergeRight, CellTypeA, Value)
                            Next
                        End If
                        If LoopR = 0 Then
                            CKG.DicFrameTopWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameBottomWidth.Edit(LoopR - 1, LoopC, CellTypeA, Value)
                        End If
                        If LoopC = 0 Then
                            CKG.DicFrameLeftWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                        Else
                            CKG.DicFrameRightWidth.Edit(LoopR, LoopC - 1, CellTypeA, Value)
                        End If
                        CKG.DicFrameRightWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                        CKG.DicFrameBottomWidth.Edit(LoopR, LoopC, CellTypeA, Value)
                    End Select
                    ' increment loop index
                    LoopC += 1
                End While
                ' increment loop index
                LoopR += 1
            End While
        End Select
        End Set
    End Property


    ''' <summary>
    ''' Indicates the width of multiple parallel lines relative to a base width.
    ''' </summary>
    Public Property CompoundArray() as  Single()
        Get
            ' Each branch first collects the stored array, then returns CKG.CompoundArrayNothing
            ' when the dictionary gave Nothing. Callers such as CopyTo receive that fallback value
            ' for an edge whose stored array is Nothing.
            Select Case CellTypeA
            Case CellKind.DefaultCell
                ' compoundValues starts as Nothing. A PositionA matching none of the cases
                ' therefore falls through to the fallback below instead of returning an unassigned
                ' variable.
                Dim compoundValues() as Single = Nothing
                Select Case PositionA
                Case Position.Top
                    compoundValues = _
                        CKG.DicFrameTopCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.Left
                    compoundValues = _
                        CKG.DicFrameLeftCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.Right
                    compoundValues = _
                        CKG.DicFrameRightCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    compoundValues = _
                        CKG.DicFrameBottomCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    throw new InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                End Select
                ' The same Nothing check ends every branch. This getter never passes Nothing
                ' through from the dictionary itself, only whatever CKG.CompoundArrayNothing
                ' holds.
                If compoundValues Is Nothing Then
                    return CKG.CompoundArrayNothing
                Else
                    return compoundValues
                End If
            Case CellKind.Row
                Dim compoundValues() as Single = Nothing
                Select Case PositionA
                Case Position.Top
                    If Row1 = 0 Then
                        compoundValues = _
                            CKG.DicFrameTopCompoundArray.GetValue(Row1, Col1, _
                            CellTypeA)
                    Else
                        ' Example: Row1 = 1 with Top reads DicFrameBottomCompoundArray at (0,
                        ' Col1), the same key the Row setter writes for the top of row 1.
                        compoundValues = _
                            CKG.DicFrameBottomCompoundArray.GetValue(Row1 - 1, _
                            Col1, CellTypeA)
                    End If
                ' As in Color and Width, a row's Left and Right share the left dictionary on read,
                ' because the setter writes both sides together.
                Case Position.Left, Position.Right
                    compoundValues = _
                        CKG.DicFrameLeftCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    compoundValues = _
                        CKG.DicFrameBottomCompoundArray.GetValue(Row1, Col1, _
                        CellTypeA)
                Case Position.All
                    throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
                End Select
                If compoundValues Is Nothing Then
                    Return CKG.CompoundArrayNothing
                Else
                    Return compoundValues
                End If
            Case CellKind.Column
                Dim compoundValues() as Single = Nothing
                Select Case PositionA
                Case Position.Top, Position.Bottom
                    compoundValues = _
                        CKG.DicFrameTopCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.Left
                    If Col1 = 0 Then
                        compoundValues = _
                            CKG.DicFrameLeftCompoundArray.GetValue(Row1, Col1, _
                            CellTypeA)
                    Else
                        ' Example: Col1 = 2 with Left reads the right array of (Row1, 1), the
                        ' column to its left.
                        compoundValues = _
                            CKG.DicFrameRightCompoundArray.GetValue(Row1, Col1 - 1, _
                            CellTypeA)
                    End If
                Case Position.Right
                    compoundValues = _
                    CKG.DicFrameRightCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.All
                    Throw New InvalidOperationException( _
                        CKG.ResMan.GetString("Err046") _
                    )
                End Select
                If compoundValues Is Nothing Then
                    Return CKG.CompoundArrayNothing
                Else
                    Return compoundValues
                End If
            Case CellKind.Cell
                Dim compoundValues() as Single = Nothing
                Select Case PositionA
                Case Position.Top
                    If Row1 = 0 Then
                        compoundValues = _
                            CKG.DicFrameTopCompoundArray.GetValue(Row1, Col1, _
                            CellTypeA)
                    Else
                        ' Cell reads combine the row rule for Top with the column rule for Left.
                        ' Example: cell (4, 0) with Top reads the bottom array of (3, 0), while
                        ' Left reads the left array of (4, 0) because it is in column 0.
                        compoundValues = _
                            CKG.DicFrameBottomCompoundArray.GetValue(Row1 - 1, Col1, _
                            CellTypeA)
                    End If
                Case Position.Left
                    If Col1 = 0 Then
                        compoundValues = _
                            CKG.DicFrameLeftCompoundArray.GetValue(Row1, Col1, _
                            CellTypeA)
                    Else
                        compoundValues = _
                            CKG.DicFrameRightCompoundArray.GetValue(Row1, Col1 - 1, _
                            CellTypeA)
                    End If
                Case Position.Right
                    compoundValues = _
                        CKG.DicFrameRightCompoundArray.GetValue(Row1, Col1, CellTypeA)
                Case Position.Bottom
                    compoundValues = _
                        CKG.DicFrameBottomCompoundArray.GetValue(Row1, Col1, _
                        CellTypeA)
                Case Position.All
                    throw new InvalidOperationException(CKG.ResMan.GetString("Err046"))
                End Select
                If compoundValues Is Nothing Then
                    Return CKG.CompoundArrayNothing
                Else
                    Return compoundValues
                End If
            End Select
            ' Reached only when CellTypeA matches none of the four kinds. The getter then returns
            ' the fallback array rather than throwing, as Width does.
            Return CKG.CompoundArrayNothing
        End Get
        Set( ByVal Value() as  Single)
        ' border position
        ' cell type
        Select Case CellTypeA
        ' The setter passes Value, including Nothing, unchanged to each Edit call. A Nothing
        ' stored this way reads back through the getter above as CKG.CompoundArrayNothing.
        Case CellKind.DefaultCell
            Select Case PositionA
            Case Position.Top
                CKG.DicFrameTopCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameBottomCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Left
                CKG.DicFrameLeftCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameRightCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Right
                CKG.DicFrameRightCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameLeftCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.Bottom
                CKG.DicFrameBottomCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameTopCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
            Case Position.All
                CKG.DicFrameTopCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameLeftCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameRightCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
                CKG.DicFrameBottomCompoundArray.Edit(Row1, Col1, CellTypeA, Value)
            End Select
        ' Example for Top with Row1 = 0 and Row2 = 1: row 0 writes the top array at (0, Col1), and
        ' row 1 writes the bottom array, also at (0, Col1). Both dictionaries are therefore
        ' touched at row 0.
        Case CellKind.Row
            ' loop rows
            For LoopR = Row1 To Row2
                Select Case PositionA
                Case Position.Top
                    If LoopR = 0 Then
                        CKG.DicFrameTopCompoundArray.Edit(LoopR, Col1, CellTypeA, _
                            Value)
                    Else
                        CKG.DicFrameBottomCompoundArray.Edit(LoopR - 1, Col1, _
                            CellTypeA, Value)
                    End If
                Case Position.Left, Position.Right
                    CKG.DicFrameLeftCompoundArray.Edit(LoopR, Col1, CellTypeA, Value)
                    CKG.DicFrameRightCompoundArray.Edit(LoopR, Col1, CellTypeA, Value)
                Case Position.Bottom
                    CKG.DicFrameBottomCompoundArray.Edit(LoopR, Col1, CellTypeA, _
                        Value)
                Case Position.All
                    CKG.DicFrameLeftCompoundArray.Edit(LoopR, Col1, CellTypeA, _
                        Value)
                    CKG.DicFrameRightCompoundArray.Edit(LoopR, Col1, CellTypeA, _
                        Value)
                    CKG.DicFrameBottomCompoundArray.Edit(LoopR, Col1, CellTypeA, _
                        Value)
                    ' The same row-0 split applies inside All, so the top of the first row stays
                    ' in the top dictionary while later tops are stored as bottoms of the row
                    ' above.
                    If LoopR = 0 Then
                        CKG.DicFrameTopCompoundArray.Edit(LoopR, Col1, CellTypeA, _
                            Value)
                    Else
                        CKG.DicFrameBottomCompoundArray.Edit(LoopR - 1, Col1, _
                        CellTypeA, Value)
                    End If
                End Select
            Next
        ' Example for All with Col1 = 0 and Col2 = 1 at row Row1: column 0 gets top, bottom, right
        ' and its own left. Column 1 gets top, bottom and right, and writes the right of column 0
        ' a second time as its left.
        Case CellKind.Column
            ' loop columns
            For LoopC = Col1 To Col2
                Select Case PositionA
                Case Position.Top, Position.Bottom
                    CKG.DicFrameTopCompoundArray.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameBottomCompoundArray.Edit(Row1, LoopC, CellTypeA, _
                        Value)
                Case Position.Left
                    If LoopC = 0 Then
                        CKG.DicFrameLeftCompoundArray.Edit(Row1, LoopC, CellTypeA, _
                            Value)
                    Else
                        CKG.DicFrameRightCompoundArray.Edit(Row1, LoopC - 1, _
                        CellTypeA, Value)
                    End If
                Case Position.Right
                    CKG.DicFrameRightCompoundArray.Edit(Row1, LoopC, CellTypeA, _
                        Value)
                Case Position.All
                    CKG.DicFrameTopCompoundArray.Edit(Row1, LoopC, CellTypeA, Value)
                    CKG.DicFrameBottomCompoundArray.Edit(Row1, LoopC, CellTypeA, _
                        Value)
                    CKG.DicFrameRightCompoundArray.Edit(Row1, LoopC, CellTypeA, _
                        Value)
                    If LoopC = 0 Then
                        CKG.DicFrameLeftCompoundArray.Edit(Row1, LoopC, CellTypeA, _
                            Value)
                    Else
                        CKG.DicFrameRightCompoundArray.Edit(Row1, LoopC - 1, _
                        CellTypeA, Value)
                    End If
                End Select
            Next
        ' The merge handling below matches the Color and Width setters, so a merged block's edges
        ' carry the same pattern as its color and width.
        Case CellKind.Cell
            ' loop rows
            LoopR = Row1
            While LoopR <= Row2
                ' loop columns
                LoopC = Col1
                While LoopC <= Col2
                    ' "get merge information (old/new value)"
                    MergeA = CKG.DicMerge.GetValue(LoopR, LoopC)
                    Select Case PositionA
                    Case Position.Top
                        ' Example: a block at (0, 3) with MergeRight = 1 writes the top arrays of
                        ' (0, 3) and (0, 4), because row 0 has no row above to hold a bottom edge.
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                If LoopR = 0 Then
                                    CKG.DicFrameTopCompoundArray.Edit(LoopR, LoopMC, _
                                    CellTypeA, Value)
                                Else
                                    CKG.DicFrameBottomCompoundArray.Edit(LoopR - 1, _
                                    LoopMC, CellTypeA, Value)
                                End If
                            Next
                        End If
                        If LoopR = 0 Then
                            CKG.DicFrameTopCompoundArray.Edit(LoopR, LoopC, _
                            CellTypeA, Value)
                        Else
                            CKG.DicFrameBottomCompoundArray.Edit(LoopR - 1, _
                            LoopC, CellTypeA, Value)
                        End If
                    Case Position.Left
                        ' Example: a block at (2, 0) with MergeDown = 1 writes the left arrays of
                        ' (2, 0) and (3, 0), since column 0 keeps its own left edge.
                        If MergeA.IsMerge() Then
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                If LoopC = 0 Then
                                    CKG.DicFrameLeftCompoundArray.Edit(LoopMR, LoopC, _
                                    CellTypeA, Value)
                                Else
                                    CKG.DicFrameRightCompoundArray.Edit(LoopMR, _
                                    LoopC - 1, CellTypeA, Value)
                                End If
                            Next
                        End If
                        If LoopC = 0 Then
                            CKG.DicFrameLeftCompoundArray.Edit(LoopR, LoopC, _
                            CellTypeA, Value)
                        Else
                            CKG.DicFrameRightCompoundArray.Edit(LoopR, _
                            LoopC - 1, CellTypeA, Value)
                        End If
                    Case Position.Right
                        ' Rows LoopR to LoopR + MergeDown each receive the pattern on the right
                        ' edge of the block's last column.
                        If MergeA.IsMerge() Then
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                CKG.DicFrameRightCompoundArray.Edit(LoopMR, _
                                    LoopC + MergeA.MergeRight, CellTypeA, Value)
                            Next
                        End If
                        CKG.DicFrameRightCompoundArray.Edit(LoopR, LoopC, _
                            CellTypeA, Value)
                    Case Position.Bottom
                        ' Columns LoopC to LoopC + MergeRight each receive the pattern on the
                        ' bottom edge of the block's last row.
                        If MergeA.IsMerge() Then
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                CKG.DicFrameBottomCompoundArray.Edit( _
                                    LoopR + MergeA.MergeDown, LoopMC, CellTypeA, _
                                    Value)
                            Next
                        End If
                        CKG.DicFrameBottomCompoundArray.Edit(LoopR, LoopC, _
                            CellTypeA, Value)
                    Case Position.All
                        If MergeA.IsMerge() Then
                            ' This first pass covers the block's top and bottom edges. The second
                            ' pass below covers its left and right edges, so every outer edge of
                            ' the block receives Value.
                            For LoopMC = LoopC To LoopC + MergeA.MergeRight
                                If LoopR = 0 Then
                                    CKG.DicFrameTopCompoundArray.Edit(LoopR, LoopMC, _
                                        CellTypeA, Value)
                                Else
                                    CKG.DicFrameBottomCompoundArray.Edit( _
                                        LoopR - 1, LoopMC, CellTypeA, Value)
                                End If
                                ' checking the merge information, corrected on 2006-03-10 
                                CKG.DicFrameBottomCompoundArray.Edit( _
                                    LoopR + MergeA.MergeDown, LoopMC, CellTypeA, _
                                    Value)
                            Next
                            For LoopMR = LoopR To LoopR + MergeA.MergeDown
                                If LoopC = 0 Then
                                    CKG.DicFrameLeftCompoundArray.Edit(LoopMR, _
                                        LoopC, CellTypeA, Value)
                                Else
                                    CKG.DicFrameRightCompoundArray.Edit(LoopMR, _
                                        LoopC - 1, CellTypeA, Value)
                                End If
                                ' checking the merge information, corrected on 2006-03-10 
                                CKG.DicFrameRightCompoundArray.Edit(LoopMR, _
                                    LoopC + MergeA.MergeRight, CellTypeA, Value)
                            Next
                        End If
                        ' The anchor cell's top and left follow the shared-edge rule, so the row-0
                        ' and column-0 checks decide between the cell's own key and its
                        ' neighbour's.
                        If LoopR = 0 Then
                            CKG.DicFrameTopCompoundArray.Edit(LoopR, LoopC, _
                                CellTypeA, Value)
                        Else
                            CKG.DicFrameBottomCompoundArray.Edit(LoopR - 1, LoopC, _
                                CellTypeA, Value)
                        End If
                        If LoopC = 0 Then
                            CKG.DicFrameLeftCompoundArray.Edit(LoopR, LoopC, _
                                CellTypeA, Value)
                        Else
                            CKG.DicFrameRightCompoundArray.Edit(LoopR, LoopC - 1, _
                                CellTypeA, Value)
                        End If
                        ' The anchor's right and bottom are written last and need no zero-index
                        ' check, because they are always stored on the cell itself.
                        CKG.DicFrameRightCompoundArray.Edit(LoopR, LoopC, _
                            CellTypeA, Value)
                        CKG.DicFrameBottomCompoundArray.Edit(LoopR, LoopC, _
                            CellTypeA, Value)
                    End Select
                    ' increment loop index
                    LoopC += 1
                End While
                ' increment loop index
                LoopR += 1
            End While
        End Select
        End Set
    End Property


    ''' <summary>
    ''' Ctor. Sets the reference to RaltaLia.
    ''' </summary>
    ''' <param name="RaltaLiaA">The reference to RaltaLia to be passed.</param>
    Public Sub New(ByVal RaltaLiaA as RaltaLia)
        ' Every property and CopyTo reads and writes through this reference, so it must not be
        ' Nothing. The Friend range, position and kind fields stay at zero until other code
        ' assigns them.
        CKG = RaltaLiaA
    End Sub

End Class

End Namespace
