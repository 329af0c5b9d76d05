#Region "Imports"
Option Strict On
Option Explicit On

Imports ZenvoTo.RaltaLia.Infrastructure
#End Region

Namespace Infrastructure
   ''' <summary>
   ''' Frame line style for one side of the grid, or for Position.All. Under All, setters forward
   ''' the value to the four side styles and getters raise Err046, since the sides may differ.
   ''' </summary>
   Public Class GridFrameStyle

#Region "Varibles"
      'KsGridへの参照
      Private CKG As RaltaLia
      '座標
      Private PositionA As Position
      ''' <summary>
      ''' These backing fields are used only when PositionA is a single side. For Position.All,
      ''' every getter throws before reading them and every setter forwards instead, so they keep
      ''' their defaults, such as Color.Empty, width 0 and offset 0.
      ''' </summary>
      Private ColorA As System.Drawing.Color
      Private WidthA As Integer
      Private CompoundArrayA() As Single
      Private DashOffsetA As Single
      Private DashPatternA() As Single
      ''' <summary>
      ''' Until it is set, this holds the enum's zero value, DashStyle.Solid, so a new side style
      ''' reads back as solid.
      ''' </summary>
      Private DashStyleA As System.Drawing.Drawing2D.DashStyle
#End Region


#Region "プロパティの実態"
      Public Property Color() As System.Drawing.Color
         Get
            ' The check runs before any read, so an All instance never returns a value that might
            ' hold for only some of the sides.
            If PositionA = Position.All Then
               Throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
            End If
            Return ColorA
         End Get
         Set(ByVal value As System.Drawing.Color)
            If PositionA = Position.All Then
               ' The value goes to each of the four side styles in turn through DicGrid. Nothing
               ' is stored on this All instance, so a later read here still throws.
               CKG.DicGrid.TopFrameStyle.Color = value
               CKG.DicGrid.LeftFrameStyle.Color = value
               CKG.DicGrid.RightFrameStyle.Color = value
               CKG.DicGrid.BottomFrameStyle.Color = value
            Else
               ' A single-side instance stores the value only for itself, and the other sides are
               ' left unchanged.
               ColorA = value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Width is kept as an integer, and this setter checks no upper bound.
      ''' </summary>
      Public Property Width() As Integer
         Get
            If PositionA = Position.All Then
               Throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
            End If
            Return WidthA
         End Get
         Set(ByVal value As Integer)
            ' Negative widths are clamped to 0 before being stored or forwarded to the four sides.
            If value < 0 Then value = 0
            ' This Select has the same two branches as the If blocks in the other setters: All
            ' forwards the value, and any other position stores it locally.
            Select Case PositionA
               Case Position.All
                  ' The sides receive the clamped value, so setting -3 on All passes 0 to all
                  ' four.
                  CKG.DicGrid.TopFrameStyle.Width = value
                  CKG.DicGrid.LeftFrameStyle.Width = value
                  CKG.DicGrid.RightFrameStyle.Width = value
                  CKG.DicGrid.BottomFrameStyle.Width = value
               Case Else
                  WidthA = value
            End Select
         End Set
      End Property

      Public Property CompoundArray() As Single()
         Get
            If PositionA = Position.All Then
               Throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
            End If

            ' An unset compound array reads as CKG.CompoundArrayNothing rather than Nothing.
            If CompoundArrayA Is Nothing Then
               ' The value an unset side reports therefore comes from CKG.CompoundArrayNothing,
               ' not from this class.
               Return CKG.CompoundArrayNothing
            End If
            Return CompoundArrayA
         End Get
         Set(ByVal value As Single())
            If PositionA = Position.All Then
               ' The same array object is handed to all four side styles.
               CKG.DicGrid.TopFrameStyle.CompoundArray = value
               CKG.DicGrid.LeftFrameStyle.CompoundArray = value
               CKG.DicGrid.RightFrameStyle.CompoundArray = value
               CKG.DicGrid.BottomFrameStyle.CompoundArray = value
            Else
               ' The array reference itself is kept, so later changes to the caller's array show
               ' up here.
               CompoundArrayA = value
            End If
         End Set
      End Property

      ''' <summary>
      ''' DashOffset follows the same All-forwarding pattern, and the value is stored as given with
      ''' no range check.
      ''' </summary>
      Public Property DashOffset() As Single
         Get
            If PositionA = Position.All Then
               Throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
            End If
            Return DashOffsetA
         End Get
         Set(ByVal value As Single)
            If PositionA = Position.All Then
               CKG.DicGrid.TopFrameStyle.DashOffset = value
               CKG.DicGrid.LeftFrameStyle.DashOffset = value
               CKG.DicGrid.RightFrameStyle.DashOffset = value
               CKG.DicGrid.BottomFrameStyle.DashOffset = value
            Else
               DashOffsetA = value
            End If
         End Set
      End Property

      Public Property DashPattern() As Single()
         Get
            If PositionA = Position.All Then
               Throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
            End If
            ' Unlike CompoundArray, an unset pattern is returned as Nothing.
            Return DashPatternA
         End Get
         Set(ByVal value As Single())
            ' As with CompoundArray, one array object is passed to all four sides, and Nothing is
            ' forwarded as it is.
            If PositionA = Position.All Then
               CKG.DicGrid.TopFrameStyle.DashPattern = value
               CKG.DicGrid.LeftFrameStyle.DashPattern = value
               CKG.DicGrid.RightFrameStyle.DashPattern = value
               CKG.DicGrid.BottomFrameStyle.DashPattern = value
            Else
               DashPatternA = value
            End If
         End Set
      End Property

      Public Property DashStyle() As System.Drawing.Drawing2D.DashStyle
         Get
            If PositionA = Position.All Then
               Throw New InvalidOperationException(CKG.ResMan.GetString("Err046"))
            End If
            Return DashStyleA
         End Get
         Set(ByVal value As System.Drawing.Drawing2D.DashStyle)
            ' DashStyle keeps the same rule: setting it on All changes each side, and reading it
            ' on All raises Err046.
            If PositionA = Position.All Then
               CKG.DicGrid.TopFrameStyle.DashStyle = value
               CKG.DicGrid.LeftFrameStyle.DashStyle = value
               CKG.DicGrid.RightFrameStyle.DashStyle = value
               CKG.DicGrid.BottomFrameStyle.DashStyle = value
            Else
               DashStyleA = value
            End If
         End Set
      End Property

#End Region


      ''' <summary>
      ''' The position is fixed here; there is no member that changes it later.
      ''' </summary>
      Public Sub New(ByVal RaltaLiaA As RaltaLia, ByVal position As Position)
         '作成日：2009/07/13
         CKG = RaltaLiaA
         ' Every accessor compares this stored value only against Position.All, so any other
         ' Position value makes the instance behave as a single side that holds its own values.
         PositionA = position
      End Sub

   End Class
End Namespace
