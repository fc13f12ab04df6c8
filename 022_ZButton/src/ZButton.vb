' Draws a Button subclass as a rounded, pill-shaped control with a vertical gradient fill, a
' diagonal gradient border and centred text, and picks colours from a mouse-state field. The mouse
' overrides set that field and call Invalidate, and OnPaint reads it to choose the normal or
' pressed fill and the normal or hover text colour. The drawMode style decides whether the Image
' property is painted first; ImageOnly stops after the image. Each full paint also sets the
' control's Region to the same rounded outline, so pixels outside it are clipped from the window.
' Colour setters call Invalidate so changes show at once.
Option Compare Text
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D
Public Class ZButton
    Inherits Button
#Region "標題"
    Private Enum ControlState
        Normal
        MouseEnter
        MouseLeave
        MouseHover
        Pressed
    End Enum
    ''' <summary>
    ''' Starts as Normal. OnMouseDown, OnMouseUp, OnMouseEnter and OnMouseLeave write it, and the
    ''' second Select in OnPaint is the only reader that picks fill and text colour from it.
    ''' </summary>
    Private enmState As ControlState = ControlState.Normal
    Private mBtnStyle As BUTTON_STYLE = BUTTON_STYLE.Normal
    Private mousePressed As Boolean = False

#End Region
    ' Images for left, right and fill.
    Protected imgLeft, imgFill, imgRight As Image
    Protected ButtonShadowOffset As Integer = 5
    Protected iaDefault, iaNormal As ImageAttributes
    Public Sub New()
        MyBase.New()
        Try
            ' UserPaint hands all drawing to OnPaint, and ResizeRedraw repaints on resize so the
            ' outline and Region are rebuilt for the new size. SupportsTransparentBackColor must
            ' be on before BackColor is set to Transparent below, since WinForms rejects a
            ' transparent back colour otherwise.
            SetStyle(ControlStyles.DoubleBuffer, True)
            SetStyle(ControlStyles.AllPaintingInWmPaint, False)
            SetStyle(ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)

            BackColor = Color.Transparent
            ForeColor = Color.White

            mPressedColor1 = Color.Navy
            mPressedColor2 = Color.LightSteelBlue

            clrBackground1 = Color.FromArgb(64, 64, 64)
            clrBackground2 = Color.Silver
            clrBorder1 = Color.FromArgb(229, 219, 196)
            clrBorder2 = Color.Gray
            mHoverForeColor = Color.Lime

            mBtnStyle = BUTTON_STYLE.Normal
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Insets the client area by one pixel at the top and left and by two at the right. It trims 2
    ''' rows from an even height or 3 from an odd one, so the result's height is always even and
    ''' half of it is a whole pixel. For example, both 100x30 and 100x31 give (1,1,97,28).
    ''' </summary>
    Private ReadOnly Property BorderRectangle() As Rectangle
        Get
            With Me.ClientRectangle
                If .Height Mod 2 = 0 Then
                    Return New Rectangle(1, 1, .Width - 3, .Height - 2)
                Else
                    Return New Rectangle(1, 1, .Width - 3, .Height - 3)
                End If
            End With
        End Get
    End Property
    Public Enum ThemeColor
        None
        Charcoal
        BrushedMetal
    End Enum
    Public Enum BUTTON_STYLE
        Normal
        ImageOnly
        TextAndImage
    End Enum
    ''' <summary>
    ''' Selects Normal, ImageOnly or TextAndImage painting in OnPaint. The setter does not
    ''' invalidate, so a change shows at the next repaint.
    ''' </summary>
    Public Property drawMode() As BUTTON_STYLE
        Get
            Return mBtnStyle
        End Get
        Set(ByVal value As BUTTON_STYLE)
            mBtnStyle = value
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base property. Any assigned value is replaced by Standard, so the base style
    ''' stays Standard whatever callers set.
    ''' </summary>
    Public Shadows Property FlatStyle() As FlatStyle
        Get
            Return MyBase.FlatStyle
        End Get
        Set(ByVal value As FlatStyle)
            MyBase.FlatStyle = FlatStyle.Standard
        End Set
    End Property
    Dim mHoverForeColor As Color
    Public Property ButtonHoverColor() As Color
        Get
            Return mHoverForeColor
        End Get
        Set(ByVal value As Color)
            mHoverForeColor = value
            Invalidate()
        End Set
    End Property
    Dim clrBackground2, clrBackground1 As Color
    Public Property BackgroundGradientBottomColor() As Color
        Get
            Return clrBackground2
        End Get
        Set(ByVal value As Color)
            clrBackground2 = value
            Invalidate()
        End Set
    End Property
    Public Property BackgroundGradientTopColor() As Color
        Get
            Return clrBackground1
        End Get
        Set(ByVal value As Color)
            clrBackground1 = value
            Invalidate()
        End Set
    End Property
    Dim mPressedColor1, mPressedColor2 As Color
    ''' <summary>
    ''' mPressedColor1 is the start colour of the vertical gradient in OnDrawPressed, which is the
    ''' colour at the top edge.
    ''' </summary>
    Public Property PressedBackgroundGradientBottomColor() As Color
        Get
            Return mPressedColor1
        End Get
        Set(ByVal value As Color)
            mPressedColor1 = value
            Invalidate()
        End Set
    End Property
    Public Property PressedBackgroundGradientTopColor() As Color
        Get
            Return mPressedColor2
        End Get
        Set(ByVal value As Color)
            mPressedColor2 = value
            Invalidate()
        End Set
    End Property
    Dim cintShadow As Integer = 3
    Dim clrBorder1, clrBorder2 As Color
    ''' <summary>
    ''' clrBorder1 is the start colour of the forward-diagonal border brush, so it sits at the
    ''' top-left of the outline.
    ''' </summary>
    Public Property BorderGradientBottomColor() As Color
        Get
            Return clrBorder1
        End Get
        Set(ByVal value As Color)
            clrBorder1 = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Sets how many brushes GetShadowPens builds, with opacity stepping 35 per level.
    ''' </summary>
    Public Property ShadowLength() As Integer
        Get
            Return cintShadow
        End Get
        Set(ByVal value As Integer)
            cintShadow = value
            Invalidate()
        End Set
    End Property
    Public Property BorderGradientTopColor() As Color
        Get
            Return clrBorder2
        End Get
        Set(ByVal value As Color)
            clrBorder2 = value
            Invalidate()
        End Set
    End Property
    Protected Sub DrawText(ByVal g As Graphics)
        Dim myRect As New RectangleF(0, 0, Width, Height - ButtonShadowOffset)
        Dim Offset As Integer = 1
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
    End Sub
    ''' <summary>
    ''' The background is painted first so a transparent BackColor shows the parent behind the
    ''' button. The smoothing mode is saved here and put back at the end because the same Graphics
    ''' is shared with later paint code.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Me.OnPaintBackground(pevent)
        Dim g As Graphics = pevent.Graphics
        Dim sm As SmoothingMode = pevent.Graphics.SmoothingMode
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' ImageOnly returns right after the image, so for that style no body, text or Region
        ' update happens on this pass. TextAndImage draws the image and then falls through, so the
        ' body is painted over it.
        Select Case mBtnStyle
            Case BUTTON_STYLE.ImageOnly
                onDrawImage(g)
                Exit Sub
            Case BUTTON_STYLE.TextAndImage
                onDrawImage(g)
        End Select
        ' Normal and MouseLeave both get the normal fill with ForeColor text. MouseEnter keeps the
        ' normal fill but uses the hover colour. Pressed uses the pressed gradient with
        ' hover-coloured text.
        Select Case enmState
            Case ControlState.Normal
                Me.OnDrawNormal(g)
                Me.OnDrawText(pevent.Graphics)
            Case ControlState.MouseEnter
                Me.OnDrawNormal(g)
                Me.OnDrawHoverText(pevent.Graphics)
            Case ControlState.MouseLeave
                Me.OnDrawNormal(g)
                Me.OnDrawText(pevent.Graphics)
            Case ControlState.Pressed
                Me.OnDrawPressed(g)
                Me.OnDrawHoverText(pevent.Graphics)
        End Select

        ' Grows BorderRectangle by one pixel on every side, e.g. (1,1,97,28) becomes (0,0,99,30),
        ' so the clipping Region encloses the stroked border.
        Dim rc As Rectangle = New Rectangle(BorderRectangle.X - 1, BorderRectangle.Y - 1, BorderRectangle.Width + 2, BorderRectangle.Height + 2)
        'For transparent button, You can see a solid border if the The parent control is not solid color. 
        'With this painting you can see the border is "Rounded" 
        Me.Region = New Region(GetGraphicPath(rc))
        pevent.Graphics.SmoothingMode = sm
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mevent)
        ' Only a single left click shows the pressed look; the second press of a double-click
        ' (Clicks = 2) and other buttons leave the state unchanged.
        If mevent.Button = MouseButtons.Left And mevent.Clicks = 1 Then
            enmState = ControlState.Pressed
            Me.Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        Me.Invalidate()
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(mevent)
        ' Resets to Normal even while the pointer is still over the control, so hover text does
        ' not return until the next MouseEnter.
        enmState = ControlState.Normal
        Me.Invalidate()
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        enmState = ControlState.MouseLeave
        Me.Invalidate()
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        enmState = ControlState.MouseEnter
        Me.Invalidate()

    End Sub

    Private Sub OnDrawHoverText(ByVal g As Graphics)
        ' Centres the measured text in BorderRectangle. For a 97-pixel-wide rectangle and
        ' 40-pixel-wide text, the left edge is 1 + (97 - 40) / 2 = 29.5. When the control is
        ' disabled, gray replaces the hover colour.
        Dim strSize As SizeF = g.MeasureString(Me.Text, Me.Font)
        Dim PrintPoint As New RectangleF(BorderRectangle.Left + (BorderRectangle.Width - strSize.Width) / 2.0F, _
                                         BorderRectangle.Top + (BorderRectangle.Height - strSize.Height) / 2.0F, _
                                         strSize.Width, _
                                         strSize.Height)
        'Draw text
        If Me.Enabled Then
            g.DrawString(Me.Text, Me.Font, New SolidBrush(mHoverForeColor), PrintPoint)
        Else
            g.DrawString(Me.Text, Me.Font, New SolidBrush(Color.Gray), PrintPoint)
        End If

    End Sub
    Private Sub OnDrawText(ByVal g As Graphics)
        ' Same centring as OnDrawHoverText, but an enabled control uses ForeColor.
        Dim strSize As SizeF = g.MeasureString(Me.Text, Me.Font)
        Dim PrintPoint As New RectangleF(BorderRectangle.Left + (BorderRectangle.Width - strSize.Width) / 2.0F, _
                                         BorderRectangle.Top + (BorderRectangle.Height - strSize.Height) / 2.0F, _
                                         strSize.Width, _
                                         strSize.Height)
        'Draw text
        If Me.Enabled Then
            g.DrawString(Me.Text, Me.Font, New SolidBrush(Me.ForeColor), PrintPoint)
        Else
            g.DrawString(Me.Text, Me.Font, New SolidBrush(Color.Gray), PrintPoint)
        End If

    End Sub
    ''' <summary>
    ''' Builds a capsule: a top line between the two arc centres, then a right half-circle from 270°
    ''' sweeping 180°, a bottom line back, and a left half-circle from 90°. Each half-circle has a
    ''' diameter equal to the height. For (0,0,99,30) the top line runs from x=15 to x=84. iOffset
    ''' shortens the bottom line by one pixel at each end when the height is odd.
    ''' </summary>
    Private Function GetGraphicPath(ByVal rc As Rectangle) As System.Drawing.Drawing2D.GraphicsPath
        Dim iOffset As Integer = CInt(IIf(rc.Height Mod 2 = 0, 0, 1))
        Dim gp As New GraphicsPath
        gp.AddLine(rc.Left + CSng(rc.Height / 2.0), CSng(rc.Top), _
                    rc.Right - CSng(rc.Height / 2.0), CSng(rc.Top))
        gp.AddArc(rc.Right - rc.Height, rc.Top, rc.Height, rc.Height, 270, 180)
        gp.AddLine(rc.Right - CSng(rc.Height / 2.0) - iOffset, CSng(rc.Bottom), _
                    rc.Left + CSng(rc.Height / 2.0) + iOffset, CSng(rc.Bottom))
        gp.AddArc(rc.Left, rc.Top, rc.Height, rc.Height, 90, 180)
        gp.CloseFigure()
        Return gp
    End Function
    ''' <summary>
    ''' Strokes the same outline as GetGraphicPath with four separate calls, so the border matches
    ''' the fill and Region exactly.
    ''' </summary>
    Private Sub DrawBorder(ByVal g As Graphics, ByVal p As Pen, ByVal rc As Rectangle)
        Dim iOffset As Integer = CInt(IIf(rc.Height Mod 2 = 0, 0, 1))
        g.DrawLine(p, rc.Left + CSng(rc.Height / 2.0), CSng(rc.Top), _
                    rc.Right - CSng(rc.Height / 2.0), CSng(rc.Top))
        g.DrawArc(p, rc.Right - rc.Height, rc.Top, rc.Height, rc.Height, 270, 180)
        g.DrawLine(p, rc.Right - CSng(rc.Height / 2.0) - iOffset, CSng(rc.Bottom), _
                    rc.Left + CSng(rc.Height / 2.0) + iOffset, CSng(rc.Bottom))
        g.DrawArc(p, rc.Left, rc.Top, rc.Height, rc.Height, 90, 180)
    End Sub
    ''' <summary>
    ''' Returns cintShadow black brushes whose alpha starts at cintShadow * 35 and falls by 35 per
    ''' step; 3 gives 105, 70, 35. A value of 0 yields an empty array. Values above 7 push the first
    ''' alpha past 255, which Color.FromArgb rejects with an exception.
    ''' </summary>
    Private Function GetShadowPens() As System.Drawing.Brush()
        Dim brushs(Me.cintShadow - 1) As System.Drawing.Brush
        Dim iStep As Integer = 35
        Dim iAlpha As Integer = Me.cintShadow * iStep
        For i As Integer = 0 To brushs.GetUpperBound(0)
            brushs(i) = New SolidBrush(Color.FromArgb(iAlpha - i * iStep, Color.Black))
        Next
        Return brushs
    End Function
    Private Sub onDrawImage(ByVal g As Graphics)
        ' Draws the image at its natural size, centred on the control's width and height. When no
        ' image is set, nothing is drawn.
        If Image IsNot Nothing Then
            Dim x As Double = (Me.Bounds.Width - Image.Width) / 2
            Dim y As Double = (Me.Bounds.Height - Image.Height) / 2
            g.DrawImage(Image, New RectangleF(CSng(x), CSng(y), Image.Width, Image.Height))
        End If
    End Sub

    ''' <summary>
    ''' Fills only where BorderRectangle and the capsule overlap, so square corners stay unpainted.
    ''' With factors 0, 0.08, 1 at positions 0, 0.44, 1, the colour moves just 8% of the way to the
    ''' end colour over the top 44%, then reaches it at the bottom. The border reuses the same blend
    ''' on a diagonal brush.
    ''' </summary>
    Private Sub OnDrawPressed(ByVal g As Graphics)
        Dim rctBtn As Rectangle = BorderRectangle
        Dim path As GraphicsPath = GetGraphicPath(rctBtn)
        Dim reg As New Region(BorderRectangle)
        reg.Intersect(path)
        Dim gradientBrush As New LinearGradientBrush(rctBtn, mPressedColor1, mPressedColor2, LinearGradientMode.Vertical)
        Dim factors As Single() = {0.0F, 0.08F, 1.0F}
        Dim positions As Single() = {0.0F, 0.44F, 1.0F}
        Dim blend As New Blend()
        blend.Factors = factors
        blend.Positions = positions
        gradientBrush.Blend = blend
        g.FillRegion(gradientBrush, reg)
        Dim borderBrush As New LinearGradientBrush(BorderRectangle, clrBorder1, clrBorder2, LinearGradientMode.ForwardDiagonal)
        borderBrush.Blend = blend
        Dim bPen As New Pen(borderBrush)
        DrawBorder(g, bPen, BorderRectangle)
    End Sub
    ''' <summary>
    ''' Same steps as OnDrawPressed but with the background gradient colours. The two methods must
    ''' be kept in step if the shape or blend changes.
    ''' </summary>
    Private Sub OnDrawNormal(ByVal g As Graphics)
        Dim rctBtn As Rectangle = BorderRectangle
        Dim path As GraphicsPath = GetGraphicPath(rctBtn)
        Dim reg As New Region(BorderRectangle)
        reg.Intersect(path)
        Dim gradientBrush As New LinearGradientBrush(rctBtn, clrBackground1, clrBackground2, LinearGradientMode.Vertical)
        Dim factors As Single() = {0.0F, 0.08F, 1.0F}
        Dim positions As Single() = {0.0F, 0.44F, 1.0F}
        Dim blend As New Blend()
        blend.Factors = factors
        blend.Positions = positions
        gradientBrush.Blend = blend
        g.FillRegion(gradientBrush, reg)
        Dim borderBrush As New LinearGradientBrush(BorderRectangle, clrBorder1, clrBorder2, LinearGradientMode.ForwardDiagonal)
        borderBrush.Blend = blend
        Dim bPen As New Pen(borderBrush)
        DrawBorder(g, bPen, BorderRectangle)

    End Sub

End Class
