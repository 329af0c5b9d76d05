' User-facing settings for one RaltaLia grid, exposed as properties that forward to the grid's own
' members. The class keeps no state besides the grid reference given to the constructor, so each
' read returns the grid's current value and each write takes effect on the grid at once. Most
' properties pass straight through to MouseA, FocusingA, DrawingA, DicGrid, Sorting or the grid
' itself. Two write-only properties set whole groups of flags together, Scrolling folds two
' scroll-bar flags into one Scroll value, and PanSpeed is the only property that checks its range.
Namespace Infrastructure
Public Class User

#Region "Variables"
    ''' <summary>
    ''' Grid whose settings this object reads and writes; set once by the constructor, and if it is
    ''' Nothing every property access throws NullReferenceException.
    ''' </summary>
    Private CKG As RaltaLia
#End Region

#Region "Settings"
    ''' <summary>
    ''' Writes one value to the row, column and comment flags that the UseContext properties expose,
    ''' and also to FocusingA.Use_AutoAdjustA. That flag is shared with UseKeyAll and
    ''' Use_AutoAdjust, so whichever of them is written last decides its value. UseContextMenuA
    ''' itself is not written here.
    ''' </summary>
    WriteOnly Property UseContextMenuAll As Boolean
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextAddRowA = value
            CKG.MouseA.UseContextAddColA = value
            CKG.MouseA.UseContextAddRowA = value
            CKG.MouseA.UseContextAddColA = value
            CKG.MouseA.UseContextDelRowA = value
            CKG.MouseA.UseContextDelColA = value
            CKG.MouseA.UseContextAddCommentA = value
            CKG.MouseA.UseContextDelCommentA = value
            CKG.FocusingA.Use_AutoAdjustA = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes MouseA.UseContextMenuA, which no bulk setter in this class touches.
    ''' </summary>
    Public Property UseContextMenu As Boolean
        Get
            Return CKG.MouseA.UseContextMenuA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextMenuA = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to MouseA; a later write to UseContextMenuAll overwrites it.
    ''' </summary>
    Public Property UseContextAddRow As Boolean
        Get
            Return CKG.MouseA.UseContextAddRowA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextAddRowA = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to MouseA; a later write to UseContextMenuAll overwrites it.
    ''' </summary>
    Public Property UseContextAddCol As Boolean
        Get
            Return CKG.MouseA.UseContextAddColA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextAddColA = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to MouseA; UseContextMenuAll also writes this flag.
    ''' </summary>
    Public Property UseContextDelRow As Boolean
        Get
            Return CKG.MouseA.UseContextDelRowA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextDelRowA = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to MouseA; UseContextMenuAll also writes this flag.
    ''' </summary>
    Public Property UseContextDelCol As Boolean
        Get
            Return CKG.MouseA.UseContextDelColA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextDelColA = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to MouseA; UseContextMenuAll also writes this flag.
    ''' </summary>
    Public Property UseContextAddComment As Boolean
        Get
            Return CKG.MouseA.UseContextAddCommentA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextAddCommentA = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to MouseA; UseContextMenuAll also writes this flag.
    ''' </summary>
    Public Property UseContextDelComment As Boolean
        Get
            Return CKG.MouseA.UseContextDelCommentA
        End Get
        Set(ByVal value As Boolean)
            CKG.MouseA.UseContextDelCommentA = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one value to Use_AutoAdjustA and to every one of the 26 key flags that the UseKey
    ''' properties below expose. Reading a single UseKey property afterwards returns this value
    ''' until it is written on its own.
    ''' </summary>
    WriteOnly Property UseKeyAll As Boolean
        Set(ByVal value As Boolean)
            CKG.FocusingA.Use_AutoAdjustA = value
            CKG.FocusingA.UseKey_Ctrl_AA = value
            CKG.FocusingA.UseKey_Ctrl_XA = value
            CKG.FocusingA.UseKey_Ctrl_CA = value
            CKG.FocusingA.UseKey_Ctrl_VA = value
            CKG.FocusingA.UseKey_Ctrl_UpA = value
            CKG.FocusingA.UseKey_Ctrl_DownA = value
            CKG.FocusingA.UseKey_Ctrl_LeftA = value
            CKG.FocusingA.UseKey_Ctrl_RightA = value
            CKG.FocusingA.UseKey_Ctrl_Shift_UpA = value
            CKG.FocusingA.UseKey_Ctrl_Shift_DownA = value
            CKG.FocusingA.UseKey_Ctrl_Shift_LeftA = value
            CKG.FocusingA.UseKey_Ctrl_Shift_RightA = value
            CKG.FocusingA.UseKey_Shift_UpA = value
            CKG.FocusingA.UseKey_Shift_DownA = value
            CKG.FocusingA.UseKey_Shift_LeftA = value
            CKG.FocusingA.UseKey_Shift_RightA = value
            CKG.FocusingA.UseKey_UpA = value
            CKG.FocusingA.UseKey_DownA = value
            CKG.FocusingA.UseKey_LeftA = value
            CKG.FocusingA.UseKey_RightA = value
            CKG.FocusingA.UseKey_DeleteA = value
            CKG.FocusingA.UseKey_HomeA = value
            CKG.FocusingA.UseKey_EndA = value
            CKG.FocusingA.UseKey_PageUpA = value
            CKG.FocusingA.UseKey_PageDownA = value
            CKG.FocusingA.UseKey_F4A = value
        End Set
    End Property

    ''' <summary>
    ''' One flag with three writers: this property, UseContextMenuAll and UseKeyAll; the last write
    ''' wins.
    ''' </summary>
    Public Property Use_AutoAdjust As Boolean
        Get
            Return CKG.FocusingA.Use_AutoAdjustA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.Use_AutoAdjustA = value
        End Set
    End Property

    ''' <summary>
    ''' Each UseKey property from here on reads and writes the FocusingA field of the same name plus
    ''' a trailing A, and UseKeyAll overwrites all of them.
    ''' </summary>
    Public Property UseKey_Ctrl_A As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_AA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_AA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_X As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_XA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_XA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_C As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_CA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_CA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_V As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_VA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_VA = value
        End Set
    End Property

    ''' <summary>
    ''' Ctrl-arrow flags; each of the four is stored on its own in FocusingA.
    ''' </summary>
    Public Property UseKey_Ctrl_Up As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_UpA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_UpA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_Down As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_DownA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_DownA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_Left As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_LeftA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_LeftA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_Right As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_RightA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_RightA = value
        End Set
    End Property

    ''' <summary>
    ''' Ctrl+Shift-arrow flags, kept apart from the plain Shift and Ctrl flags.
    ''' </summary>
    Public Property UseKey_Ctrl_Shift_Up As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_Shift_UpA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_Shift_UpA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_Shift_Down As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_Shift_DownA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_Shift_DownA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_Shift_Left As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_Shift_LeftA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_Shift_LeftA = value
        End Set
    End Property

    Public Property UseKey_Ctrl_Shift_Right As Boolean
        Get
            Return CKG.FocusingA.UseKey_Ctrl_Shift_RightA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Ctrl_Shift_RightA = value
        End Set
    End Property

    ''' <summary>
    ''' Shift-arrow flags; turning one off leaves the Ctrl+Shift flag for that arrow unchanged.
    ''' </summary>
    Public Property UseKey_Shift_Up As Boolean
        Get
            Return CKG.FocusingA.UseKey_Shift_UpA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Shift_UpA = value
        End Set
    End Property

    Public Property UseKey_Shift_Down As Boolean
        Get
            Return CKG.FocusingA.UseKey_Shift_DownA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Shift_DownA = value
        End Set
    End Property

    Public Property UseKey_Shift_Left As Boolean
        Get
            Return CKG.FocusingA.UseKey_Shift_LeftA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Shift_LeftA = value
        End Set
    End Property

    Public Property UseKey_Shift_Right As Boolean
        Get
            Return CKG.FocusingA.UseKey_Shift_RightA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_Shift_RightA = value
        End Set
    End Property

    ''' <summary>
    ''' Plain arrow key flags, stored separately from their modifier versions.
    ''' </summary>
    Public Property UseKey_Up As Boolean
        Get
            Return CKG.FocusingA.UseKey_UpA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_UpA = value
        End Set
    End Property

    Public Property UseKey_Down As Boolean
        Get
            Return CKG.FocusingA.UseKey_DownA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_DownA = value
        End Set
    End Property

    Public Property UseKey_Left As Boolean
        Get
            Return CKG.FocusingA.UseKey_LeftA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_LeftA = value
        End Set
    End Property

    Public Property UseKey_Right As Boolean
        Get
            Return CKG.FocusingA.UseKey_RightA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_RightA = value
        End Set
    End Property

    ''' <summary>
    ''' Delete key flag, passed straight to FocusingA.
    ''' </summary>
    Public Property UseKey_Delete As Boolean
        Get
            Return CKG.FocusingA.UseKey_DeleteA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_DeleteA = value
        End Set
    End Property

    ''' <summary>
    ''' Home, End, PageUp and PageDown flags below follow the same pass-through pattern.
    ''' </summary>
    Public Property UseKey_Home As Boolean
        Get
            Return CKG.FocusingA.UseKey_HomeA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_HomeA = value
        End Set
    End Property

    Public Property UseKey_End As Boolean
        Get
            Return CKG.FocusingA.UseKey_EndA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_EndA = value
        End Set
    End Property

    Public Property UseKey_PageUp As Boolean
        Get
            Return CKG.FocusingA.UseKey_PageUpA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_PageUpA = value
        End Set
    End Property

    Public Property UseKey_PageDown As Boolean
        Get
            Return CKG.FocusingA.UseKey_PageDownA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_PageDownA = value
        End Set
    End Property

    ''' <summary>
    ''' F4 key flag, the last flag that UseKeyAll writes.
    ''' </summary>
    Public Property UseKey_F4 As Boolean
        Get
            Return CKG.FocusingA.UseKey_F4A
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UseKey_F4A = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the ResizingMethods value through to MouseA unchanged.
    ''' </summary>
    Public Property Resizing As ResizingMethods
        Get
            Return CKG.MouseA.Resizing
        End Get
        Set(value As ResizingMethods)
            CKG.MouseA.Resizing = value
        End Set
    End Property

    ''' <summary>
    ''' Built from the two DicGrid scroll-bar flags; for example, horizontal enabled and vertical
    ''' disabled gives Scroll.Horizontal, and both disabled gives Scroll.None.
    ''' </summary>
    Public Property Scrolling As Scroll
        Get
            Select Case CKG.DicGrid.HScrollBarEnabled
                Case True
                    Select Case CKG.DicGrid.VScrollBarEnabled
                        Case True
                            Return Scroll.Both
                        Case Else
                            Return Scroll.Horizontal
                    End Select
                Case Else
                    Select Case CKG.DicGrid.VScrollBarEnabled
                        Case True
                            Return Scroll.Vertical
                        Case Else
                            Return Scroll.None
                    End Select
            End Select
        End Get
        Set(value As Scroll)
            ' Each of the four Scroll values sets both flags, so reading the property back returns
            ' the same value; a number outside the enum matches no Case and leaves both flags
            ' unchanged.
            Select Case value
                Case Scroll.Both
                    CKG.DicGrid.HScrollBarEnabled = True
                    CKG.DicGrid.VScrollBarEnabled = True
                Case Scroll.Horizontal
                    CKG.DicGrid.HScrollBarEnabled = True
                    CKG.DicGrid.VScrollBarEnabled = False
                Case Scroll.Vertical
                    CKG.DicGrid.HScrollBarEnabled = False
                    CKG.DicGrid.VScrollBarEnabled = True
                Case Scroll.None
                    CKG.DicGrid.HScrollBarEnabled = False
                    CKG.DicGrid.VScrollBarEnabled = False
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Stored in FocusingA as a FocusingMethods value.
    ''' </summary>
    Public Property Focusing As FocusingMethods
        Get
            Return CKG.FocusingA.FocusingMethod
        End Get
        Set(value As FocusingMethods)
            CKG.FocusingA.FocusingMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in FocusingA as a SelectionMethods value.
    ''' </summary>
    Public Property SelectionMethod As SelectionMethods
        Get
            Return CKG.FocusingA.SelectionMethod
        End Get
        Set(value As SelectionMethods)
            CKG.FocusingA.SelectionMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Stored on the grid itself rather than on one of its helper objects.
    ''' </summary>
    Public Property DrawingWithScrolling As Boolean
        Get
            Return CKG.DrawWithScrolling
        End Get
        Set(value As Boolean)
            CKG.DrawWithScrolling = value
        End Set
    End Property

    ''' <summary>
    ''' Reached through MouseA.SizeAdjuster, so both of those objects must exist on the grid.
    ''' </summary>
    Public Property DrawingWithResizing As Boolean
        Get
            Return CKG.MouseA.SizeAdjuster.DrawWithResizing
        End Get
        Set(value As Boolean)
            CKG.MouseA.SizeAdjuster.DrawWithResizing = value
        End Set
    End Property

    ''' <summary>
    ''' The four scroll change amounts are passed to DrawingA with no range check, so zero or
    ''' negative values are stored as given.
    ''' </summary>
    Public Property VScrollBarSmallChange As Integer
        Get
            Return CKG.DrawingA.VScrollBarSmallChange
        End Get
        Set(value As Integer)
            CKG.DrawingA.VScrollBarSmallChange = value
        End Set
    End Property

    Public Property HScrollBarSmallChange As Integer
        Get
            Return CKG.DrawingA.HScrollBarSmallChange
        End Get
        Set(value As Integer)
            CKG.DrawingA.HScrollBarSmallChange = value
        End Set
    End Property

    Public Property VScrollBarLargeChange As Integer
        Get
            Return CKG.DrawingA.VScrollBarLargeChange
        End Get
        Set(value As Integer)
            CKG.DrawingA.VScrollBarLargeChange = value
        End Set
    End Property

    Public Property HScrollBarLargeChange As Integer
        Get
            Return CKG.DrawingA.HScrollBarLargeChange
        End Get
        Set(value As Integer)
            CKG.DrawingA.HScrollBarLargeChange = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in FocusingA as an EnterEditableMethods value.
    ''' </summary>
    Public Property EnterEditableMethod As EnterEditableMethods
        Get
            Return CKG.FocusingA.EnterEditableMethod
        End Get
        Set(value As EnterEditableMethods)
            CKG.FocusingA.EnterEditableMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in FocusingA as MovingDirectionOfFocus, under a different name from this property.
    ''' </summary>
    Public Property MoveFocusWhenEnterKey As MovingDirectionFocus
        Get
            Return CKG.FocusingA.MovingDirectionOfFocus
        End Get
        Set(value As MovingDirectionFocus)
            CKG.FocusingA.MovingDirectionOfFocus = value
        End Set
    End Property

    ''' <summary>
    ''' The three sort settings below are held by the grid's Sorting object.
    ''' </summary>
    Public Property SortByMouse As SortByMouseMethods
        Get
            Return CKG.Sorting.SortByMouse
        End Get
        Set(value As SortByMouseMethods)
            CKG.Sorting.SortByMouse = value
        End Set
    End Property

    Public Property SortTypeByMouse As SortType
        Get
            Return CKG.Sorting.SortTypeByMouse
        End Get
        Set(value As SortType)
            CKG.Sorting.SortTypeByMouse = value
        End Set
    End Property

    Public Property UseLastOrder As Boolean
        Get
            Return CKG.Sorting.UseLastOrder
        End Get
        Set(value As Boolean)
            CKG.Sorting.UseLastOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in MouseA as CanShowCellToolTip.
    ''' </summary>
    Public Property CanShowCellToolTip As Boolean
        Get
            Return CKG.MouseA.CanShowCellToolTip
        End Get
        Set(value As Boolean)
            CKG.MouseA.CanShowCellToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in DrawingA as PanningA.
    ''' </summary>
    Public Property Panning As Boolean
        Get
            Return CKG.DrawingA.PanningA
        End Get
        Set(value As Boolean)
            CKG.DrawingA.PanningA = value
        End Set
    End Property

    ''' <summary>
    ''' The only property here that checks its range; valid speeds are 1 to 20.
    ''' </summary>
    Public Property PanSpeed As Integer
        Get
            Return CKG.DrawingA.PanSpeedA
        End Get
        Set(value As Integer)
            ' For example, 0 or 21 throws an ArgumentException whose message comes from the grid's
            ' resources under "Err011", and the old speed is kept; 1 and 20 are accepted.
            If value < 1 Or value > 20 Then
                Throw New ArgumentException(CKG.ResMan.GetString("Err011"))
            Else
                CKG.DrawingA.PanSpeedA = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike PanSpeed, the value is stored in MouseA with no range check.
    ''' </summary>
    Public Property MouseWheelSpeed As Integer
        Get
            Return CKG.MouseA.MouseWheelSpeedA
        End Get
        Set(value As Integer)
            CKG.MouseA.MouseWheelSpeedA = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in FocusingA as UpdateOnLeaveA.
    ''' </summary>
    Public Property UpdateOnLeave As Boolean
        Get
            Return CKG.FocusingA.UpdateOnLeaveA
        End Get
        Set(value As Boolean)
            CKG.FocusingA.UpdateOnLeaveA = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Keeps the reference only; no setting is read or changed when the object is built.
    ''' </summary>
    Sub New(ByVal RaltaLiaA As RaltaLia)
        CKG = RaltaLiaA
    End Sub
#End Region

#Region "Touch Screen"
    ''' <summary>
    ''' Stored in MouseA as ScrollByDragA.
    ''' </summary>
    Public Property ScrollByDrag As Boolean
        Get
            Return CKG.MouseA.ScrollByDragA
        End Get
        Set(value As Boolean)
            CKG.MouseA.ScrollByDragA = value
        End Set
    End Property

#End Region

End Class
End Namespace
