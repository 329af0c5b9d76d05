' Reads and writes text-formatting attributes (format string, font, string format and its parts)
' for a rectangular block of cells of one cell kind, keeping the values in dictionaries of the
' RaltaLia object given to the constructor. Every getter reports the value of the block's top-left
' cell (Row1, Col1), and every setter writes one value into each cell from Row1 to Row2 and Col1
' to Col2. Partial setters take the top-left cell's current font or string format, change one part
' and spread that result over the whole block. The kind and the four bounds are Friend fields that
' are left to code in the assembly; until they are assigned, the bounds are zero and the block is
' the single cell (0,0).
Imports System.Drawing
Imports System.Runtime.Serialization, ZenvoTo.RaltaLia.Infrastructure.DicClasses

Namespace Infrastructure

    Public Class TextStyle

        ''' <summary>
        ''' Owner whose DicFormat, DicFont and DicStringFormat hold the per-cell values; it is set
        ''' only in the constructor, and every property goes through it.
        ''' </summary>
        Dim CKG As RaltaLia
        ''' <summary>
        ''' Third key of every GetValue and Edit call, so the same row and column can hold separate
        ''' styles for each cell kind.
        ''' </summary>
        Friend CellTypeA As CellKind
        ''' <summary>
        ''' Row1 and Col1 mark the top-left cell, which every getter reads and every partial setter
        ''' starts from.
        ''' </summary>
        Friend Row1 As Integer
        Friend Col1 As Integer
        ''' <summary>
        ''' Row2 and Col2 are inclusive bounds; if either is below its start value, the setter loops
        ''' run zero times and nothing is written, while getters still read (Row1, Col1).
        ''' </summary>
        Friend Row2 As Integer
        Friend Col2 As Integer

        ''' <summary>
        ''' Copies through the property setters, so the destination's own block and cell kind
        ''' receive the values. StringFormat is set before its parts, so the part setters begin from
        ''' this instance's top-left format. Font already carries style, size and name, so those are
        ''' not copied separately.
        ''' </summary>
        Public Sub CopyTo(ByVal destinationTextStyles As TextStyle)
            With destinationTextStyles
                .FormatString = FormatString
                .Font = Font
                .StringFormat = StringFormat
                .StringAlignment = StringAlignment
                .StringFormatFlags = StringFormatFlags
                .StringLineAlignment = StringLineAlignment
                .StringTrimming = StringTrimming
            End With
        End Sub

        Public Property FormatString() As String
            Get
                ' Example of the block loop used by every setter: with Row1=2, Row2=3, Col1=0 and
                ' Col2=1, Edit runs four times, for (2,0), (2,1), (3,0) and (3,1).
                Return CKG.DicFormat.GetValue(Row1, Col1, CellTypeA)
            End Get
            Set(ByVal Value As String)
                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicFormat.Edit(LoopR, LoopC, CellTypeA, Value)
                    Next
                Next
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return CKG.DicFont.GetValue(Row1, Col1, CellTypeA)
            End Get
            Set(ByVal Value As Font)
                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicFont.Edit(LoopR, LoopC, CellTypeA, Value)
                    Next
                Next
            End Set
        End Property

        Public Property FontStyle() As FontStyle
            Get
                Return CKG.DicFont.GetValue(Row1, Col1, CellTypeA).Style
            End Get
            Set(ByVal Value As FontStyle)
                ' A new Font is built from the top-left cell's name and size, and that one Font
                ' goes to every cell. For example, with Arial 10 Regular at the top-left and Bold
                ' requested, every cell in the block becomes Arial 10 Bold, even if it had another
                ' name or size before.
                Dim SFF As Font = CKG.DicFont.GetValue(Row1, Col1, CellTypeA)
                SFF = New Font(SFF.Name, SFF.Size, Value)

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicFont.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        Public Property FontSize() As Single
            Get
                Return CKG.DicFont.GetValue(Row1, Col1, CellTypeA).Size
            End Get
            Set(ByVal Value As Single)
                ' Negative sizes are raised to zero before the Font is built; the name and style
                ' still come from the top-left cell.
                If Value < 0 Then Value = 0

                Dim SFF As Font = CKG.DicFont.GetValue(Row1, Col1, CellTypeA)
                SFF = New Font(SFF.Name, Value, SFF.Style)

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicFont.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return CKG.DicFont.GetValue(Row1, Col1, CellTypeA).Name
            End Get
            Set(ByVal Value As String)
                ' Keeps the top-left cell's size and style and swaps only the family name, then
                ' writes that font to the whole block.
                Dim SFF As Font = CKG.DicFont.GetValue(Row1, Col1, CellTypeA)
                SFF = New Font(Value, SFF.Size, SFF.Style)

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicFont.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' Loop counters are instance fields shared by all setters, not locals, so a setter leaves
        ''' them at their last loop values.
        ''' </summary>
        Dim LoopR As Integer
        Dim LoopC As Integer

        ''' <summary>
        ''' Replaces the whole StringFormat of each cell in the block. It is Friend, so outside the
        ''' assembly the format can only be changed through its single-part properties.
        ''' </summary>
        Friend Property StringFormat() As StringFormat
            Get
                Return CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA)
            End Get
            Set(ByVal value As StringFormat)
                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicStringFormat.Edit(LoopR, LoopC, CellTypeA, value)
                    Next
                Next
            End Set
        End Property

        Public Property StringAlignment() As StringAlignment
            Get
                Return CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).Alignment
            End Get
            Set(ByVal value As StringAlignment)
                ' The copy constructor gives a new StringFormat, so the object stored for the
                ' top-left cell is not changed in place. The copy carries every other top-left
                ' setting (line alignment, flags, trimming) to each cell in the block.
                Dim SFF As New StringFormat(CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA))
                SFF.Alignment = value

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicStringFormat.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        Public Property StringFormatFlags() As StringFormatFlags
            Get
                Return CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).FormatFlags
            End Get
            Set(ByVal value As StringFormatFlags)
                ' The same copy-and-spread pattern as StringAlignment, changing only FormatFlags.
                Dim SFF As New StringFormat(CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA))
                SFF.FormatFlags = value

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicStringFormat.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        Public Property StringLineAlignment() As StringAlignment
            Get
                Return CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).LineAlignment
            End Get
            Set(ByVal value As StringAlignment)
                ' Changes only the vertical LineAlignment of a copy of the top-left format.
                Dim SFF As New StringFormat(CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA))
                SFF.LineAlignment = value

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicStringFormat.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        Public Property StringTrimming() As StringTrimming
            Get
                Return CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).Trimming
            End Get
            Set(ByVal value As StringTrimming)
                ' Changes only Trimming of a copy of the top-left format.
                Dim SFF As New StringFormat(CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA))
                SFF.Trimming = value

                For LoopR = Row1 To Row2
                    For LoopC = Col1 To Col2
                        CKG.DicStringFormat.Edit(LoopR, LoopC, CellTypeA, SFF)
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' Combines the horizontal Alignment (first part of the name) and the vertical
        ''' LineAlignment (second part) of the top-left cell into one of nine values; for example,
        ''' Far with Near gives FarNear. The format is looked up again for each part.
        ''' </summary>
        Public Overloads Property Alignment() As StringAlignmentHV
            Get
                Select Case CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).Alignment
                    Case StringAlignment.Near
                        Select Case CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).LineAlignment
                            Case StringAlignment.Near
                                Return StringAlignmentHV.NearNear
                            Case StringAlignment.Center
                                Return StringAlignmentHV.NearCenter
                            Case StringAlignment.Far
                                Return StringAlignmentHV.NearFar
                            ' Any value other than Near, Center or Far in either part raises
                            ' InvalidOperationException instead of returning a value.
                            Case Else
                                Throw New InvalidOperationException("An unexpected error has occured.")
                        End Select
                    Case StringAlignment.Center
                        Select Case CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).LineAlignment
                            Case StringAlignment.Near
                                Return StringAlignmentHV.CenterNear
                            Case StringAlignment.Center
                                Return StringAlignmentHV.CenterCenter
                            Case StringAlignment.Far
                                Return StringAlignmentHV.CenterFar
                            Case Else
                                Throw New InvalidOperationException("An unexpected error has occured.")
                        End Select
                    Case StringAlignment.Far
                        Select Case CKG.DicStringFormat.GetValue(Row1, Col1, CellTypeA).LineAlignment
                            Case StringAlignment.Near
                                Return StringAlignmentHV.FarNear
                            Case StringAlignment.Center
                                Return StringAlignmentHV.FarCenter
                            Case StringAlignment.Far
                                Return StringAlignmentHV.FarFar
                            Case Else
                                Throw New InvalidOperationException("An unexpected error has occured.")
                        End Select
                    Case Else
                        Throw New InvalidOperationException("An unexpected error has occured.")
                End Select
            End Get
            Set(ByVal value As StringAlignmentHV)
                ' Each case calls the StringAlignment setter first and the StringLineAlignment
                ' setter second, so the block is written twice. The second call copies the
                ' top-left format that already holds the new horizontal value. A value outside the
                ' nine cases matches no branch and changes nothing.
                Select Case value
                    Case StringAlignmentHV.NearNear
                        StringAlignment = StringAlignment.Near
                        StringLineAlignment = StringAlignment.Near
                    Case StringAlignmentHV.NearCenter
                        StringAlignment = StringAlignment.Near
                        StringLineAlignment = StringAlignment.Center
                    Case StringAlignmentHV.NearFar
                        StringAlignment = StringAlignment.Near
                        StringLineAlignment = StringAlignment.Far
                    Case StringAlignmentHV.CenterNear
                        StringAlignment = StringAlignment.Center
                        StringLineAlignment = StringAlignment.Near
                    Case StringAlignmentHV.CenterCenter
                        StringAlignment = StringAlignment.Center
                        StringLineAlignment = StringAlignment.Center
                    Case StringAlignmentHV.CenterFar
                        StringAlignment = StringAlignment.Center
                        StringLineAlignment = StringAlignment.Far
                    Case StringAlignmentHV.FarNear
                        StringAlignment = StringAlignment.Far
                        StringLineAlignment = StringAlignment.Near
                    Case StringAlignmentHV.FarCenter
                        StringAlignment = StringAlignment.Far
                        StringLineAlignment = StringAlignment.Center
                    Case StringAlignmentHV.FarFar
                        StringAlignment = StringAlignment.Far
                        StringLineAlignment = StringAlignment.Far
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Stores only the owner; the cell kind and the bounds keep their default values until they
        ''' are assigned.
        ''' </summary>
        Public Sub New(ByVal RaltaLiaA As RaltaLia)
            CKG = RaltaLiaA
        End Sub

    End Class

End Namespace
