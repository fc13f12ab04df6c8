Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Public Class ZButtonTests
    ''' <summary>
    ''' Renders the button off-screen at its own size. Pixels the button does not paint keep the new
    ''' bitmap's zero alpha.
    ''' </summary>
    Private Shared Function Paint(ByVal btn As ZButton.ZButton) As Bitmap
        Dim bmp As New Bitmap(btn.Width, btn.Height)
        btn.DrawToBitmap(bmp, New Rectangle(0, 0, btn.Width, btn.Height))
        Return bmp
    End Function

    ''' <summary>
    ''' Each channel may differ by less than 40, because a gradient pixel near an edge is blended
    ''' and is not exactly the end colour.
    ''' </summary>
    Private Shared Function IsNear(ByVal c As Color, ByVal expected As Color) As Boolean
        Return Math.Abs(CInt(c.R) - expected.R) < 40 AndAlso Math.Abs(CInt(c.G) - expected.G) < 40 AndAlso Math.Abs(CInt(c.B) - expected.B) < 40
    End Function

    <Fact>
    Public Sub NormalStylePaintsTheThemeGradientInsideThePillAndImageOnlyPaintsJustTheImage()
        Using btn As New ZButton.ZButton()
            btn.Size = New Size(100, 30)
            btn.Text = ""
            btn.BackgroundGradientTopColor = Color.Red
            btn.BackgroundGradientBottomColor = Color.Blue
            Dim bmp As Bitmap = Paint(btn)
            ' Rows 3 and 27 of a 30-pixel-high button lie near the top and bottom, so they sample
            ' the two ends of the gradient.
            Assert.True(IsNear(bmp.GetPixel(50, 3), Color.Red), bmp.GetPixel(50, 3).ToString())
            Assert.True(IsNear(bmp.GetPixel(50, 27), Color.Blue), bmp.GetPixel(50, 27).ToString())
            Assert.Equal(0, bmp.GetPixel(1, 2).A)  ' the rounded end leaves the corner unpainted

            ' Pressing paints the pressed gradient instead.
            btn.PressedBackgroundGradientBottomColor = Color.Yellow
            btn.PressedBackgroundGradientTopColor = Color.Lime
            ' OnMouseDown is not public, so reflection calls it to put the button into its pressed
            ' state without real mouse input.
            btn.GetType().GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(btn, {New MouseEventArgs(MouseButtons.Left, 1, 50, 15, 0)})
            bmp = Paint(btn)
            Assert.True(IsNear(bmp.GetPixel(50, 3), Color.Yellow), bmp.GetPixel(50, 3).ToString())

            Dim img As New Bitmap(10, 10)
            Using g As Graphics = Graphics.FromImage(img)
                g.Clear(Color.Green)
            End Using
            btn.Image = img
            btn.drawMode = ZButton.ZButton.BUTTON_STYLE.ImageOnly
            bmp = Paint(btn)
            Assert.True(IsNear(bmp.GetPixel(50, 15), Color.Green), bmp.GetPixel(50, 15).ToString())
            ' The 10x10 image is centred in the 100x30 button, so it spans x = (100 - 10) / 2 = 45
            ' to 54. x = 50 is green and x = 80 is outside it.
            Assert.Equal(0, bmp.GetPixel(80, 15).A)  ' the image keeps its size, centred; no pill fill
        End Using
    End Sub

    ''' <summary>
    ''' Copies one screen pixel at a client point. This shows what the window really displays, which
    ''' DrawToBitmap does not.
    ''' </summary>
    Private Shared Function OnScreen(ByVal btn As ZButton.ZButton, ByVal x As Integer, ByVal y As Integer) As Color
        Dim p As Point = btn.PointToScreen(New Point(x, y))
        Using shot As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(shot)
                g.CopyFromScreen(p, Point.Empty, shot.Size)
            End Using
            Return shot.GetPixel(0, 0)
        End Using
    End Function

    ''' <summary>
    ''' Pumps messages every 20 ms for up to 5 seconds, until the condition holds, so pending paints
    ''' get done. On timeout it simply returns and leaves the check to the caller's assert.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub StaysOnScreenWhenRepaintedAfterHoverAndWhenDisabled()
        ' The first paint sets the button's Region from its outline; the repaints are clipped to it.
        Using form As New Form()
            form.BackColor = Color.Green
            form.StartPosition = FormStartPosition.Manual
            form.Location = New Point(0, 0)
            form.ClientSize = New Size(200, 60)
            Dim btn As New ZButton.ZButton()
            btn.Text = ""
            btn.Bounds = New Rectangle(10, 10, 100, 30)
            btn.BackgroundGradientTopColor = Color.Red
            ' Both gradient colours are red, so any pixel inside the pill is red wherever it is
            ' sampled.
            btn.BackgroundGradientBottomColor = Color.Red
            form.Controls.Add(btn)
            form.Show()
            Dim red As Func(Of Boolean) = Function() IsNear(OnScreen(btn, 50, 10), Color.Red)
            WaitFor(red)
            Assert.True(red(), OnScreen(btn, 50, 10).ToString())

            ' Hover is triggered through reflection, and Update forces the pending repaint before
            ' the screen is sampled.
            btn.GetType().GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(btn, {EventArgs.Empty})
            btn.Update()
            WaitFor(red)
            Assert.True(red(), "after hover: " & OnScreen(btn, 50, 10).ToString())

            ' The disabled repaint must also stay inside the region and keep the pill red.
            btn.Enabled = False
            btn.Update()
            WaitFor(red)
            Assert.True(red(), "disabled: " & OnScreen(btn, 50, 10).ToString())
        End Using
    End Sub
End Class
