' Exposes the control's helper objects and grid dimensions as properties, and builds range objects
' that address rows, columns and cells. Size and scroll properties read and write straight through
' to the shared DicGrid instance, so the control itself keeps no copy of those numbers. The Row,
' Col and Cell accessors check each index against DicGrid's current Rows and Cols and put reversed
' bounds in ascending order. Each accessor then returns a newly created range object bound to this
' control.
Partial Public Class RaltaLia
    Inherits System.Windows.Forms.UserControl

#Region "いろいろ"

#Region "Properties"

#Region " under bar "

    ''' <summary>Return KsClipboard class Object</summary>
    Public ReadOnly Property Clipboard() As ZenvoTo.RaltaLia.Infrastructure.KsClipboard
        Get
            ' Hands back the stored field on every read; nothing is created here.
            Return ClipboardA
        End Get
    End Property

    ''' <summary>Return CellToolTip class Object</summary>
    Public ReadOnly Property CellToolTip() As ZenvoTo.RaltaLia.Infrastructure.CellToolTip
        Get
            Return CellToolTipA
        End Get
    End Property

    ''' <summary>Return CommentPopUp class Object</summary>
    Public ReadOnly Property CommentPopUp() As ZenvoTo.RaltaLia.Infrastructure.CommentPopUp
        Get
            Return CommentPopUpA
        End Get
    End Property

    ''' <summary>Return Mouse class Object</summary>
    Public ReadOnly Property Mouse() As ZenvoTo.RaltaLia.Infrastructure.Mouse
        Get
            Return MouseA
        End Get
    End Property


#End Region

#Region " under grid "

    ''' <summary>number of rows</summary>
    Public Property Rows() As Integer
        Get
            ' DicGrid is the single holder of the row count, so the value read here is the same
            ' bound that the Row and Cell accessors check against.
            Return DicGrid.Rows
        End Get
        Set(ByVal value As Integer)
            ' Changing Rows moves the upper limit those accessors accept. For example, after Rows
            ' = 10, Row(9) succeeds and Row(10) throws.
            DicGrid.Rows = value
        End Set
    End Property

    ''' <summary>number of cols</summary>
    Public Property Cols() As Integer
        Get
            ' Also the bound used by the Col and Cell accessors when they check column indexes.
            Return DicGrid.Cols
        End Get
        Set(ByVal value As Integer)
            ' After Cols = 4, Col(3) is valid and Col(4) throws.
            DicGrid.Cols = value
        End Set
    End Property

    ''' <summary>number of fixed cols</summary>
    Public Property FixedCols() As Integer
        Get
            Return DicGrid.FixedCols
        End Get
        Set(ByVal value As Integer)
            ' Forwarded without any check in this file, so whatever limits apply are enforced, if
            ' at all, by DicGrid.
            DicGrid.FixedCols = value
        End Set
    End Property

    ''' <summary>number of fixed rows</summary>
    Public Property FixedRows() As Integer
        Get
            Return DicGrid.FixedRows
        End Get
        Set(ByVal value As Integer)
            DicGrid.FixedRows = value
        End Set
    End Property

    ''' <summary>Sets the upmost visible row.</summary>
    Public Property TopRow() As Integer
        Get
            Return DicGrid.TopRow
        End Get
        Set(ByVal value As Integer)
            ' Passed to DicGrid unchanged; no range check is made at this level.
            DicGrid.TopRow = value
        End Set
    End Property

    ''' <summary>Sets the left-most col visible in a grid.</summary>
    Public Property LeftCol() As Integer
        Get
            Return DicGrid.LeftCol
        End Get
        Set(ByVal value As Integer)
            DicGrid.LeftCol = value
        End Set
    End Property

    ''' <summary>Return the number of visible row lines.</summary>
    Public ReadOnly Property SeenRowLines() As Integer
        Get
            ' Taken from the Drawing object rather than from DicGrid, unlike the size and scroll
            ' properties above.
            Return Drawing.SeenRowLines
        End Get
    End Property

    ''' <summary>Return the number of visible col lines.</summary>
    Public ReadOnly Property SeenColLines() As Integer
        Get
            Return Drawing.SeenColLines
        End Get
    End Property

    ''' <summary>Return a Drawing class instance.</summary>
    Public ReadOnly Property Drawing() As ZenvoTo.RaltaLia.Infrastructure.Drawing
        Get
            Return DrawingA
        End Get
    End Property

    ''' <summary>Return a Printing class instance.</summary>
    Public ReadOnly Property Printing() As ZenvoTo.RaltaLia.Infrastructure.Printing
        Get
            Return PrintingA
        End Get
    End Property

    ''' <summary>Return a Grid class instance.</summary>
    Public ReadOnly Property Grid() As ZenvoTo.RaltaLia.Infrastructure.Grid
        Get
            ' The same object the size properties forward to, so setting Grid.Rows has the same
            ' effect as setting Rows.
            Return DicGrid
        End Get
    End Property

    ''' <summary>Return a DefaultCell class instance.</summary>
    Public ReadOnly Property DefaultCell() As ZenvoTo.RaltaLia.Infrastructure.DefaultCell
        Get
            Return DefaultCellStyleA
        End Get
    End Property

#End Region


#Region " under properties "

    ''' <summary>Return range object indicated a row of grid. (read only)</summary>
    Default Public ReadOnly Property Row(ByVal row1 As Integer) As ZenvoTo.RaltaLia.Infrastructure.Row
        Get
            ' Valid indexes run from 0 to Rows - 1. With Rows = 5, both -1 and 5 raise the
            ' exception carrying the Err036 resource message.
            If row1 < 0 OrElse row1 >= DicGrid.Rows Then
                Throw New InvalidAccessException(ResMan.GetString("Err036"))
            End If

            ' A fresh range is made on each call and given Me, so it refers back to this control.
            Dim c As New ZenvoTo.RaltaLia.Infrastructure.Row(Me)
            ' For a single row, both bounds are set to the same index.
            c.Row1 = row1 : c.Row2 = row1
            Return c
        End Get
    End Property

    ''' <summary>Return range object indicated a row of grid. (read only)</summary>
    Default Public ReadOnly Property Row(ByVal row1 As Integer, ByVal row2 As Integer) As ZenvoTo.RaltaLia.Infrastructure.Row
        Get
            ' Each end is checked separately, with Err036 for the first argument and Err037 for
            ' the second, so the message shows which argument was out of range.
            If row1 < 0 OrElse row1 >= DicGrid.Rows Then
                Throw New InvalidAccessException(ResMan.GetString("Err036"))
            End If
            If row2 < 0 OrElse row2 >= DicGrid.Rows Then
                Throw New InvalidAccessException(ResMan.GetString("Err037"))
            End If

            ' Puts the bounds in ascending order so that Row1 <= Row2. Row(7, 3) therefore yields
            ' Row1 = 3 and Row2 = 7, the same as Row(3, 7); the parameters are ByVal, so the
            ' caller's variables are left unchanged.
            If row1 > row2 Then
                Dim en As Integer
                en = row1
                row1 = row2
                row2 = en
            End If

            Dim c As New ZenvoTo.RaltaLia.Infrastructure.Row(Me)
            c.Row1 = row1 : c.Row2 = row2
            Return c
        End Get
    End Property

    ''' <summary>Return range object indicated a col of grid. (read only)</summary>
    Public ReadOnly Property Col(ByVal col1 As Integer) As ZenvoTo.RaltaLia.Infrastructure.Col
        Get
            ' Unlike Row, this property is not Default, so it has to be called by name. Its column
            ' messages are Err038 and Err039.
            If col1 < 0 OrElse col1 >= DicGrid.Cols Then
                Throw New InvalidAccessException(ResMan.GetString("Err038"))
            End If

            Dim c As New ZenvoTo.RaltaLia.Infrastructure.Col(Me)
            c.Col1 = col1 : c.Col2 = col1
            Return c
        End Get
    End Property

    ''' <summary>Return range object indicated a col of grid. (read only)</summary>
    Public ReadOnly Property Col(ByVal col1 As Integer, ByVal col2 As Integer) As ZenvoTo.RaltaLia.Infrastructure.Col
        Get
            If col1 < 0 OrElse col1 >= DicGrid.Cols Then
                Throw New InvalidAccessException(ResMan.GetString("Err038"))
            End If
            If col2 < 0 OrElse col2 >= DicGrid.Cols Then
                Throw New InvalidAccessException(ResMan.GetString("Err039"))
            End If

            ' As with rows, Col(6, 2) produces Col1 = 2 and Col2 = 6.
            If col1 > col2 Then
                Dim en As Integer
                en = col1
                col1 = col2
                col2 = en
            End If


            Dim c As New ZenvoTo.RaltaLia.Infrastructure.Col(Me)
            c.Col1 = col1 : c.Col2 = col2
            Return c
        End Get
    End Property

    ''' <summary>Return range object indicated a single cell. (read only)</summary>
    Public ReadOnly Property Cell(ByVal row1 As Integer, ByVal col1 As Integer) As ZenvoTo.RaltaLia.Infrastructure.Cell
        Get
            ' The row is checked before the column. When both are out of range, the row error
            ' (Err036) is the one raised.
            If row1 < 0 OrElse row1 >= DicGrid.Rows Then
                Throw New InvalidAccessException(ResMan.GetString("Err036"))
            End If
            If col1 < 0 OrElse col1 >= DicGrid.Cols Then
                Throw New InvalidAccessException(ResMan.GetString("Err038"))
            End If

            ' All four bounds are set so that a single cell is a one-by-one range.
            Dim c As New ZenvoTo.RaltaLia.Infrastructure.Cell(Me)
            c.Row1 = row1 : c.Row2 = row1
            c.Col1 = col1 : c.Col2 = col1
            Return c
        End Get
    End Property

    ''' <summary>Return range object indicated a range of cells. (read only)</summary>
    Public ReadOnly Property Cell(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As ZenvoTo.RaltaLia.Infrastructure.Cell
        Get
            ' The checks run in the order row1, col1, row2, col2, and the first failing check
            ' decides which message is raised.
            If row1 < 0 OrElse row1 >= DicGrid.Rows Then
                Throw New InvalidAccessException(ResMan.GetString("Err036"))
            End If
            If col1 < 0 OrElse col1 >= DicGrid.Cols Then
                Throw New InvalidAccessException(ResMan.GetString("Err038"))
            End If
            If row2 < 0 OrElse row2 >= DicGrid.Rows Then
                Throw New InvalidAccessException(ResMan.GetString("Err037"))
            End If
            If col2 < 0 OrElse col2 >= DicGrid.Cols Then
                Throw New InvalidAccessException(ResMan.GetString("Err039"))
            End If

            ' Rows and columns are put in order independently. Cell(5, 8, 2, 1) gives rows 2 to 5
            ' and columns 1 to 8, so either pair of opposite corners names the same block.
            If row1 > row2 Then
                Dim en As Integer
                en = row1
                row1 = row2
                row2 = en
            End If
            If col1 > col2 Then
                Dim en As Integer
                en = col1
                col1 = col2
                col2 = en
            End If

            Dim c As New ZenvoTo.RaltaLia.Infrastructure.Cell(Me)
            c.Row1 = row1 : c.Row2 = row2
            c.Col1 = col1 : c.Col2 = col2
            Return c
        End Get
    End Property

    ''' <summary>Return a Values class instance.</summary>
    Public ReadOnly Property Values() As ZenvoTo.RaltaLia.Infrastructure.Values
        Get
            ' Returns the stored instance without creating or validating anything.
            Return ValuesA
        End Get
    End Property

    ''' <summary>Return a User class instance.</summary>
    Public ReadOnly Property User() As ZenvoTo.RaltaLia.Infrastructure.User
        Get
            ' Like the other accessors here, it returns the same stored field on every read.
            Return UserA
        End Get
    End Property


#End Region


#End Region

#End Region

End Class
