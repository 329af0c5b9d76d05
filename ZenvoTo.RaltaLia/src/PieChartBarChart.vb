' Renders two chart types into new 24-bit bitmaps: PieChart draws slices whose angles are
' proportional to element values, and BarChart stacks element bars along one axis scaled between
' Minimum and Maximum. Callers set Size, Margins, Font, colours and the Elements array through
' properties, then call DrawImage, which validates those settings and throws ArgumentException
' when they are unusable. Each DrawImage works on a copy of the elements, so its clamping never
' alters the caller's array. FrameColor set to Color.Empty suppresses outlines, and an element
' ForeColor of Color.Empty makes its label black. The returned Image belongs to the caller, who
' should dispose it.
Imports System.Drawing.Imaging

''' <summary>Pie Chart</summary>
Public Class PieChart

    ''' <summary>Pie Chart Element</summary>
    Structure PieChartElement

        ''' <summary>Value</summary>
        Dim Value As Integer
        ''' <summary>Pie Color</summary>
        Dim PieColor As Color
        ''' <summary>Text</summary>
        Dim Text As String
        ''' <summary>Foreground Color</summary>
        Dim ForeColor As Color
        ''' <summary>Highlight Flag</summary>
        Dim Highlight As Boolean
    End Structure

    ''' <summary>
    ''' SizeA is the full bitmap size in pixels; DrawImage rejects it unless both dimensions are
    ''' positive.
    ''' </summary>
    Dim SizeA As Size
    Dim BackColorA As Color = Color.White
    Dim FrameColorA As Color = Color.Black
    ''' <summary>
    ''' Margins is a reference type, so the Margins property shares this object with the caller, and
    ''' the four margin properties change that shared instance.
    ''' </summary>
    Dim MarginsA As Printing.Margins
    ''' <summary>
    ''' Holds the array reference given to Elements; DrawImage reads it but clamps values only in
    ''' its own copy.
    ''' </summary>
    Dim ElementsB() As PieChartElement
    Dim FontA As Font

    ''' <summary>
    ''' Rotation in degrees added to every slice's drawing angle, so changing it turns the whole pie
    ''' without changing slice sizes.
    ''' </summary>
    Private StartAngleA As Single

    ''' <summary>Start Angle</summary>
    Property StartAngle() As Single
        Get

            Return StartAngleA
        End Get
        Set(ByVal value As Single)
            StartAngleA = value
        End Set
    End Property

    ''' <summary>Font</summary>
    Property Font() As Font
        Get
            Return FontA
        End Get
        Set(ByVal value As Font)
            FontA = value
        End Set
    End Property

    ''' <summary>Font Style</summary>
    Public Property FontStyle() As FontStyle
        Get
            Return FontA.Style
        End Get
        Set(ByVal value As FontStyle)
            ' Font objects are not edited in place; a new Font is built from the current name and
            ' size with the requested style.
            FontA = New Font(FontA.Name, FontA.Size, value)
        End Set
    End Property

    ''' <summary>Font Size</summary>
    Public Property FontSize() As Single
        Get
            Return FontA.Size
        End Get
        Set(ByVal value As Single)
            ' Negative sizes are clamped to 0 before the new Font is constructed.
            If value < 0 Then value = 0
            FontA = New Font(FontA.Name, value, FontA.Style)
        End Set
    End Property

    ''' <summary>Font Name</summary>
    Public Property FontName() As String
        Get
            Return FontA.Name
        End Get
        Set(ByVal value As String)
            FontA = New Font(value, FontA.Size, FontA.Style)
        End Set
    End Property

    ''' <summary>Size</summary>
    Property Size() As Size
        Get
            Return SizeA
        End Get
        Set(ByVal value As Size)
            SizeA = value
        End Set
    End Property

    ''' <summary>Height</summary>
    Property Height() As Integer
        Get
            Return SizeA.Height
        End Get
        Set(ByVal value As Integer)
            ' SizeA is a field, so its Height can be set directly; the same assignment through a
            ' Size-returning property would only change a copy.
            SizeA.Height = value
        End Set
    End Property

    ''' <summary>Width</summary>
    Property Width() As Integer
        Get
            Return SizeA.Width
        End Get
        Set(ByVal value As Integer)
            SizeA.Width = value
        End Set
    End Property

    ''' <summary>Frame Color</summary>
    Property FrameColor() As Color
        Get
            Return FrameColorA
        End Get
        Set(ByVal value As Color)
            FrameColorA = value
        End Set
    End Property

    ''' <summary>Margins</summary>
    Property Margins() As Printing.Margins
        Get
            Return MarginsA
        End Get
        Set(ByVal value As Printing.Margins)
            MarginsA = value
        End Set
    End Property

    ''' <summary>Bottom Margin</summary>
    Property BottomMargin() As Integer
        Get
            Return MarginsA.Bottom
        End Get
        Set(ByVal value As Integer)
            ' Writes into the Margins instance currently held, which the caller may also hold if
            ' it was passed in through Margins.
            MarginsA.Bottom = value
        End Set
    End Property

    ''' <summary>Top Margin</summary>
    Property TopMargin() As Integer
        Get
            Return MarginsA.Top
        End Get
        Set(ByVal value As Integer)
            MarginsA.Top = value
        End Set
    End Property

    ''' <summary>Left Margin</summary>
    Property LeftMargin() As Integer
        Get
            Return MarginsA.Left
        End Get
        Set(ByVal value As Integer)
            MarginsA.Left = value
        End Set
    End Property

    ''' <summary>Right Margin</summary>
    Property RightMargin() As Integer
        Get
            Return MarginsA.Right
        End Get
        Set(ByVal value As Integer)
            MarginsA.Right = value
        End Set
    End Property

    ''' <summary>Back Color</summary>
    Property BackColor() As Color
        Get
            Return BackColorA
        End Get
        Set(ByVal value As Color)
            BackColorA = value
        End Set
    End Property

    ''' <summary>Elements</summary>
    Property Elements() As PieChartElement()
        Get
            Return ElementsB
        End Get
        Set(ByVal value As PieChartElement())
            ' The array reference is stored as given, so later edits to its elements by the caller
            ' show up in the next DrawImage.
            ElementsB = value
        End Set
    End Property


    ''' <summary>Draw Image</summary>
    Function DrawImage() As Image
        ' Checked first because the bitmap created later needs positive dimensions.
        If SizeA.Height <= 0 OrElse SizeA.Width <= 0 Then
            Throw New ArgumentException("Size is invalid.")
        End If
        ' An empty array has upper bound -1, so a zero-element chart is rejected here.
        If ElementsB.GetUpperBound(0) < 0 Then
            Throw New ArgumentException("Elements is invalid.")
        End If
        Dim Barea As Rectangle
        Dim Value As Integer
        Dim TotalValue As Integer = 0
        Dim VarStringFormat As New StringFormat
        ' Copy sized to match ElementsB; values are clamped here rather than in the caller's
        ' array.
        Dim VarPieChartElements(ElementsB.GetUpperBound(0)) As PieChartElement
        Dim Distance As Double
        Dim VarImage As Image
        Dim VarGraphics As Graphics
        Dim VarPen As Pen
        Dim VarBrush As SolidBrush
        ' Local accumulator of angles from 0 that shadows the StartAngle property inside this
        ' method; the property's rotation is applied separately through StartAngleA.
        Dim StartAngle As Single = 0
        Dim SweepAngle As Single = 0
        Dim DrawAngle As Single
        Dim TextArea As Rectangle

        VarStringFormat.Alignment = StringAlignment.Center
        VarStringFormat.LineAlignment = StringAlignment.Center
        VarStringFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Usable area inside the margins, which is then squared, shrunk and centred to become the
        ' pie's bounding box.
        Barea.Width = SizeA.Width - MarginsA.Left - MarginsA.Right
        Barea.Height = SizeA.Height - MarginsA.Top - MarginsA.Bottom
        ' Keeps the pie circular by using the smaller side for both, e.g. 200x150 becomes 150x150.
        If Barea.Width > Barea.Height Then Barea.Width = Barea.Height Else Barea.Height = Barea.Width
        ' Shrinks the pie to 90% to leave room for highlighted slices to move out; 150 becomes
        ' 135.
        Barea.Height = Barea.Height * 0.9
        ' Distance is the offset for highlighted slices: half the space freed by the shrink, less
        ' 2 pixels when that is larger than 2, e.g. (150-135)/2 = 7.5 becomes 5.5.
        Distance = (Barea.Width - Barea.Height) / 2
        If Distance > 2 Then Distance = Distance - 2
        Barea.Width = Barea.Height
        ' Centring uses the whole image size rather than the margin area, e.g. (200-135)/2 = 32.5,
        ' which Integer conversion rounds to 32.
        Barea.X = (SizeA.Width - Barea.Width) / 2
        Barea.Y = (SizeA.Height - Barea.Height) / 2
        If Barea.Width < 0 OrElse Barea.Height < 0 Then
            Throw New ArgumentException("Margins is invalid.")
        End If
        ' Negative values count as 0 both for the total and for drawing, so such elements get no
        ' slice.
        For Value = 0 To VarPieChartElements.GetUpperBound(0)
            VarPieChartElements(Value) = ElementsB(Value)
            If VarPieChartElements(Value).Value < 0 Then
                VarPieChartElements(Value).Value = 0
            End If
            TotalValue = TotalValue + VarPieChartElements(Value).Value
        Next Value
        VarImage = New Bitmap(SizeA.Width, SizeA.Height, PixelFormat.Format24bppRgb)
        VarGraphics = Graphics.FromImage(VarImage)
        VarGraphics.Clear(BackColorA)
        For Value = 0 To VarPieChartElements.GetUpperBound(0)
            ' The last element takes whatever angle remains, so rounding in earlier slices still
            ' closes the circle; values 1,1,2 give sweeps 90, 90 and 180.
            If Value = VarPieChartElements.GetUpperBound(0) Then
                SweepAngle = 360 - StartAngle
            Else
                SweepAngle = CType(360 * VarPieChartElements(Value).Value / TotalValue, Single)
            End If
            ' Keeps the running angle from passing 360 degrees.
            If StartAngle + SweepAngle > 360 Then SweepAngle = 360 - StartAngle
            If VarPieChartElements(Value).Value > 0 Then
                ' Angles follow GDI+ conventions, measured clockwise from the positive x-axis,
                ' which matches the Cos/Sin offsets below because image Y grows downward.
                DrawAngle = StartAngle + StartAngleA
                ' A highlighted slice is drawn in a box moved by Distance along the slice's middle
                ' angle, so it stands out from the centre.
                If VarPieChartElements(Value).Highlight Then
                    TextArea = Barea
                    TextArea.X += CInt(Distance * System.Math.Cos((DrawAngle + SweepAngle / 2) * System.Math.PI / 180))
                    TextArea.Y += CInt(Distance * System.Math.Sin((DrawAngle + SweepAngle / 2) * System.Math.PI / 180))
                Else
                    TextArea = Barea
                End If
                VarBrush = New SolidBrush(VarPieChartElements(Value).PieColor)
                VarGraphics.FillPie(VarBrush, TextArea, DrawAngle, SweepAngle)
                VarBrush.Dispose()
                ' Comparing to Color.Empty lets FrameColor act as an on/off switch for slice
                ' outlines.
                If FrameColorA <> Color.Empty Then
                    VarPen = New Pen(FrameColorA)
                    VarGraphics.DrawPie(VarPen, TextArea, DrawAngle, SweepAngle)
                    VarPen.Dispose()
                End If
                ' In Visual Basic, comparing Nothing with "" is True, so a missing Text skips the
                ' label just as an empty one does.
                If VarPieChartElements(Value).Text <> "" Then
                    If VarPieChartElements(Value).ForeColor = Color.Empty Then
                        VarBrush = New SolidBrush(Color.Black)
                    Else
                        VarBrush = New SolidBrush(VarPieChartElements(Value).ForeColor)
                    End If
                    ' Measured height of one line sets the label box to three lines tall.
                    Dim Size As SizeF = VarGraphics.MeasureString(VarPieChartElements(Value).Text, FontA)
                    Dim TextRectangle As Rectangle
                    ' The label box is a third of the pie's width, and longer text is trimmed with
                    ' an ellipsis by VarStringFormat.
                    TextRectangle.Width = TextArea.Width / 3
                    TextRectangle.Height = CInt(Size.Height * 3)
                    ' The label centre sits a quarter of the pie's width from its centre along the
                    ' slice's middle angle, halfway out along the radius, and uses the shifted box
                    ' for highlighted slices.
                    TextRectangle.X = TextArea.X + CInt(TextArea.Width / 2) + CInt(TextArea.Width / 4 * System.Math.Cos((DrawAngle + SweepAngle / 2) * System.Math.PI / 180))
                    TextRectangle.Y = TextArea.Y + CInt(TextArea.Height / 2) + CInt(TextArea.Height / 4 * System.Math.Sin((DrawAngle + SweepAngle / 2) * System.Math.PI / 180))
                    TextRectangle.X -= TextRectangle.Width / 2
                    TextRectangle.Y -= TextRectangle.Height / 2
                    VarGraphics.DrawString(VarPieChartElements(Value).Text, FontA, VarBrush, TextRectangle, VarStringFormat)
                    VarBrush.Dispose()
                End If
            End If
            StartAngle = StartAngle + SweepAngle
            ' StartAngle advances even for zero-valued elements, which keeps later slices at the
            ' right angles.
            If StartAngle > 360 Then StartAngle = 360
        Next Value
        VarStringFormat.Dispose()
        VarGraphics.Dispose()
        ' The Graphics is disposed before returning, but the bitmap itself passes to the caller.
        Return VarImage
    End Function

    ''' <summary>New</summary>
    Public Sub New()
        ' Default label font is a generic sans-serif face at 9 points.
        FontA = New Font(FontFamily.GenericSansSerif, 9)
        FontA = New Font(FontFamily.GenericSansSerif, 9)
        ' Margins start as a new object with all four sides zero, so the whole image is usable
        ' until the caller sets them.
        MarginsA = New Printing.Margins
        MarginsA.Top = 0
        MarginsA.Left = 0
        MarginsA.Right = 0
        MarginsA.Bottom = 0
    End Sub


End Class

''' <summary>BarChart</summary>
Public Class BarChart

    ''' <summary>BarChart Element</summary>
    Structure BarChartElement

        ''' <summary>Value</summary>
        Dim Value As Integer
        ''' <summary>Bar Color</summary>
        Dim BarColor As Color
        ''' <summary>Text</summary>
        Dim Text As String
        ''' <summary>Foreground Color</summary>
        Dim ForeColor As Color
    End Structure

    ''' <summary>
    ''' HV_A picks the stacking axis: HV.Horizontal lays bars along X and HV.Vertical along Y in
    ''' DrawImage.
    ''' </summary>
    Dim HV_A As HV = HV.Vertical
    ''' <summary>
    ''' Values below Minimum are cut from the first elements, and the span Maximum minus Minimum
    ''' fills the whole usable length.
    ''' </summary>
    Dim MinimumA As Integer = 0
    Dim MaximumA As Integer = 100
    Dim SizeA As Size
    Dim DirectionA As Direction = Direction.Normal
    Dim BackColorA As Color = Color.White
    Dim FrameColorA As Color = Color.Black
    Dim MarginsA As Printing.Margins
    ''' <summary>
    ''' Caller's array reference; DrawImage trims values only in its own copy.
    ''' </summary>
    Dim ElementsB() As BarChartElement
    ''' <summary>
    ''' Unlike PieChart, the default font is set in the field initializer rather than in New.
    ''' </summary>
    Dim FontA As Font = New Font(FontFamily.GenericSansSerif, 9)

    ''' <summary>Font</summary>
    Property Font() As Font
        Get
            Return FontA
        End Get
        Set(ByVal value As Font)
            FontA = value
        End Set
    End Property

    ''' <summary>Font Style</summary>
    Public Property FontStyle() As FontStyle
        Get
            Return FontA.Style
        End Get
        Set(ByVal value As FontStyle)
            FontA = New Font(FontA.Name, FontA.Size, value)
        End Set
    End Property

    ''' <summary>Font Size</summary>
    Public Property FontSize() As Single
        Get
            Return FontA.Size
        End Get
        Set(ByVal value As Single)
            ' Negative sizes are clamped to 0 before a new Font is built from the current name and
            ' style.
            If value < 0 Then value = 0
            FontA = New Font(FontA.Name, value, FontA.Style)
        End Set
    End Property

    ''' <summary>Font Name</summary>
    Public Property FontName() As String
        Get
            Return FontA.Name
        End Get
        Set(ByVal value As String)
            FontA = New Font(value, FontA.Size, FontA.Style)
        End Set
    End Property

    ''' <summary>HV</summary>
    Property HV() As HV
        Get
            Return HV_A
        End Get
        Set(ByVal value As HV)
            HV_A = value
        End Set
    End Property

    ''' <summary>Minimum</summary>
    Property Minimum() As Integer
        Get
            Return MinimumA
        End Get
        Set(ByVal value As Integer)
            MinimumA = value
        End Set
    End Property

    ''' <summary>Maximum</summary>
    Property Maximum() As Integer
        Get
            Return MaximumA
        End Get
        Set(ByVal value As Integer)
            MaximumA = value
        End Set
    End Property

    ''' <summary>Size</summary>
    Property Size() As Size
        Get
            Return SizeA
        End Get
        Set(ByVal value As Size)
            SizeA = value
        End Set
    End Property

    ''' <summary>Height</summary>
    Property Height() As Integer
        Get
            Return SizeA.Height
        End Get
        Set(ByVal value As Integer)
            ' Works because SizeA is a field; a property returning a Size would give back a copy.
            SizeA.Height = value
        End Set
    End Property

    ''' <summary>Width</summary>
    Property Width() As Integer
        Get
            Return SizeA.Width
        End Get
        Set(ByVal value As Integer)
            SizeA.Width = value
        End Set
    End Property

    ''' <summary>Direction</summary>
    Property Direction() As Direction
        Get
            Return DirectionA
        End Get
        Set(ByVal value As Direction)
            DirectionA = value
        End Set
    End Property

    ''' <summary>Frame Color</summary>
    Property FrameColor() As Color
        Get
            Return FrameColorA
        End Get
        Set(ByVal value As Color)
            FrameColorA = value
        End Set
    End Property

    ''' <summary>Margins</summary>
    Property Margins() As Printing.Margins
        Get
            Return MarginsA
        End Get
        Set(ByVal value As Printing.Margins)
            MarginsA = value
        End Set
    End Property

    ''' <summary>Bottom Margin</summary>
    Property BottomMargin() As Integer
        Get
            Return MarginsA.Bottom
        End Get
        Set(ByVal value As Integer)
            ' Changes the shared Margins instance, which the caller may also hold.
            MarginsA.Bottom = value
        End Set
    End Property

    ''' <summary>Top Margin</summary>
    Property TopMargin() As Integer
        Get
            Return MarginsA.Top
        End Get
        Set(ByVal value As Integer)
            MarginsA.Top = value
        End Set
    End Property

    ''' <summary>Left Margin</summary>
    Property LeftMargin() As Integer
        Get
            Return MarginsA.Left
        End Get
        Set(ByVal value As Integer)
            MarginsA.Left = value
        End Set
    End Property

    ''' <summary>Right Margin</summary>
    Property RightMargin() As Integer
        Get
            Return MarginsA.Right
        End Get
        Set(ByVal value As Integer)
            MarginsA.Right = value
        End Set
    End Property

    ''' <summary>Back Color</summary>
    Property BackColor() As Color
        Get
            Return BackColorA
        End Get
        Set(ByVal value As Color)
            BackColorA = value
        End Set
    End Property

    ''' <summary>Elements</summary>
    Property Elements() As BarChartElement()
        Get
            Return ElementsB
        End Get
        Set(ByVal value As BarChartElement())
            ElementsB = value
        End Set
    End Property

    ''' <summary>Draw Image</summary>
    Function DrawImage() As Image
        If SizeA.Height <= 0 OrElse SizeA.Width <= 0 Then
            Throw New ArgumentException("Size is invalid.")
        End If
        If ElementsB.GetUpperBound(0) < 0 Then
            Throw New ArgumentException("Elements is invalid.")
        End If
        ' VarMaximum is the value span mapped onto the full usable length; zero is allowed and
        ' gives zero-size bars below.
        Dim VarMaximum As Integer = MaximumA - MinimumA
        If VarMaximum < 0 Then
            Throw New ArgumentException("Maximum or Minimum is invalid.")
        End If
        Dim VarTotal As Integer = 0
        Dim VarStringFormat As New StringFormat
        Dim VarMinimum As Integer = MinimumA
        ' Working copy of the elements plus one rectangle per element, so every bar's position can
        ' chain from the previous one.
        Dim VarElements(ElementsB.GetUpperBound(0)) As BarChartElement
        Dim VarRectangles(ElementsB.GetUpperBound(0)) As Rectangle
        Dim Size As Size
        Dim VarImage As Image
        Dim Value As Integer
        Dim Count As Integer = 0
        Dim VarGraphics As Graphics
        Dim VarPen As Pen
        Dim VarBrush As SolidBrush
        Dim VarBar As Rectangle

        VarStringFormat.Alignment = StringAlignment.Center
        VarStringFormat.LineAlignment = StringAlignment.Center
        VarStringFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Usable area after margins; negative sizes mean the margins are wider than the image.
        Size.Width = SizeA.Width - MarginsA.Left - MarginsA.Right
        Size.Height = SizeA.Height - MarginsA.Top - MarginsA.Bottom
        If Size.Width < 0 OrElse Size.Height < 0 Then
            Throw New ArgumentException("Margins is invalid.")
        End If
        ' Clamps negatives to 0, caps the running total at Maximum, then removes Minimum from the
        ' first elements. With Min 20, Max 100 and values 30, 50, 40 the results are 10, 50, 20,
        ' which sum to the span of 80.
        For Value = 0 To VarElements.GetUpperBound(0)
            VarElements(Value) = ElementsB(Value)
            If VarElements(Value).Value < 0 Then
                VarElements(Value).Value = 0
            End If
            VarTotal += VarElements(Value).Value
            ' The part of an element that takes the running total past Maximum is cut, and every
            ' later element becomes 0.
            If VarTotal > MaximumA Then
                VarElements(Value).Value -= (VarTotal - MaximumA)
                VarTotal = MaximumA
            End If
            ' VarMinimum is the part of Minimum not yet removed; an element smaller than it is
            ' zeroed and the rest carries on to the next element.
            If VarMinimum > 0 Then
                If VarElements(Value).Value > VarMinimum Then
                    VarElements(Value).Value -= VarMinimum
                    VarMinimum = 0
                Else
                    VarMinimum -= VarElements(Value).Value
                    VarElements(Value).Value = 0
                End If
            End If
        Next Value
        VarImage = New Bitmap(SizeA.Width, SizeA.Height, PixelFormat.Format24bppRgb)
        VarGraphics = Graphics.FromImage(VarImage)
        VarGraphics.Clear(BackColorA)
        For Value = 0 To VarElements.GetUpperBound(0)
            Select Case HV
                Case HV.Horizontal
                    ' Scales a value to pixels over the usable width; with a width of 160 and a
                    ' span of 80, values 20, 50 and 10 give 40, 100 and 20 pixels, and the result
                    ' is rounded to an Integer.
                    VarRectangles(Value).Width = If(VarMaximum = 0, 0, CType(Size.Width / VarMaximum * VarElements(Value).Value, Integer))
                    VarRectangles(Value).Height = Size.Height
                    VarRectangles(Value).Y = MarginsA.Top
                    Select Case Direction
                        ' Normal direction stacks bars left to right from the left margin, each
                        ' starting where the previous one ends.
                        Case Direction.Normal
                            If Value = 0 Then
                                VarRectangles(Value).X = MarginsA.Left
                            Else
                                VarRectangles(Value).X = VarRectangles(Value - 1).X + VarRectangles(Value - 1).Width
                            End If
                        ' Reverse direction stacks bars right to left, starting from the right
                        ' margin edge.
                        Case Direction.Reverse
                            If Value = 0 Then
                                VarRectangles(Value).X = SizeA.Width - MarginsA.Right - VarRectangles(Value).Width
                            Else
                                VarRectangles(Value).X = VarRectangles(Value - 1).X - VarRectangles(Value).Width
                            End If
                    End Select
                Case HV.Vertical
                    ' Same scaling as the horizontal case, applied to the usable height.
                    VarRectangles(Value).Height = If(VarMaximum = 0, 0, CType(Size.Height / VarMaximum * VarElements(Value).Value, Integer))
                    VarRectangles(Value).Width = Size.Width
                    VarRectangles(Value).X = MarginsA.Left
                    Select Case Direction
                        ' Normal direction stacks bars upward from the bottom margin, each placed
                        ' above the previous one.
                        Case Direction.Normal
                            If Value = 0 Then
                                VarRectangles(Value).Y = SizeA.Height - MarginsA.Bottom - VarRectangles(Value).Height
                            Else
                                VarRectangles(Value).Y = VarRectangles(Value - 1).Y - VarRectangles(Value).Height
                            End If
                        ' Reverse direction stacks bars downward from the top margin.
                        Case Direction.Reverse
                            If Value = 0 Then
                                VarRectangles(Value).Y = MarginsA.Top
                            Else
                                VarRectangles(Value).Y = VarRectangles(Value - 1).Y + VarRectangles(Value - 1).Height
                            End If
                    End Select
            End Select
            ' Zero-valued elements still got a zero-size rectangle above so the chain stays
            ' intact, but nothing is drawn for them.
            If VarElements(Value).Value > 0 Then
                VarBrush = New SolidBrush(VarElements(Value).BarColor)
                VarGraphics.FillRectangle(VarBrush, VarRectangles(Value))
                VarBrush.Dispose()
                ' VarBar is the outline rectangle; DrawRectangle covers one pixel beyond Width and
                ' Height, so the trims below keep outlines within the filled area or on a shared
                ' edge.
                VarBar = VarRectangles(Value)
                Select Case HV
                    Case HV.Horizontal
                        ' Trims the cross dimension by 1 so the outline's far edge stays inside
                        ' the bar's fill.
                        VarBar.Height -= 1
                        Select Case Direction
                            Case Direction.Normal
                                ' Count counts drawn bars; the first trims its width, and later
                                ' bars move left by 1 so their left edge sits on the previous
                                ' bar's right outline (bar at X 10 draws from X 9).
                                If Count = 0 Then
                                    VarBar.Width -= 1
                                Else
                                    VarBar.X -= 1
                                End If
                            Case Direction.Reverse
                                ' Right-to-left bars already meet the previous outline at their
                                ' right edge, so only the first bar needs its width trimmed.
                                If Count = 0 Then
                                    VarBar.Width -= 1
                                End If
                        End Select
                    Case HV.Vertical
                        VarBar.Width -= 1
                        Select Case Direction
                            Case Direction.Normal
                                ' Only the first bottom-up bar is trimmed; each later bar's lower
                                ' outline falls on the previous bar's top edge.
                                If Count = 0 Then
                                    VarBar.Height -= 1
                                End If
                            Case Direction.Reverse

                        End Select
                End Select
                ' Color.Empty as FrameColor turns outlines off.
                If FrameColorA <> Color.Empty Then
                    VarPen = New Pen(FrameColorA)
                    VarGraphics.DrawRectangle(VarPen, VarBar)
                    VarPen.Dispose()
                End If
                If VarElements(Value).Text <> "" Then
                    ' Shrinks the text box by a pixel on each side so centred labels do not
                    ' overwrite the outline.
                    VarBar.Inflate(-1, -1)
                    If VarElements(Value).ForeColor = Color.Empty Then
                        VarBrush = New SolidBrush(Color.Black)
                    Else
                        VarBrush = New SolidBrush(VarElements(Value).ForeColor)
                    End If
                    VarGraphics.DrawString(VarElements(Value).Text, FontA, VarBrush, VarBar, VarStringFormat)
                    VarBrush.Dispose()
                End If
                ' Counts only bars actually drawn, so the first-bar border rules apply to the
                ' first non-zero element.
                Count += 1
            End If
        Next Value
        VarStringFormat.Dispose()
        VarGraphics.Dispose()
        ' The Graphics and StringFormat are disposed here; the returned bitmap is the caller's to
        ' dispose.
        Return VarImage
    End Function

    ''' <summary>New</summary>
    Public Sub New()
        ' Every margin starts at zero, so bars fill the whole image until margins are set.
        MarginsA = New Printing.Margins
        MarginsA.Top = 0
        MarginsA.Left = 0
        MarginsA.Right = 0
        MarginsA.Bottom = 0
    End Sub

End Class
