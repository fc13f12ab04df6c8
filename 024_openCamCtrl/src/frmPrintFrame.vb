' Shows one captured video frame in a window and lets the user print it or save it to disk. The
' constructor puts the bitmap in the picture box and keeps the caption text. Printing hands a
' PrintDocument to the print dialog, whose PrintPage handler draws the caption and then the image.
' Saving turns the chosen filter into an image format and writes the picture box image.
Imports System.Drawing.Printing
Imports System.io

Friend Class frmPrintFrame
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Caption text, set only by the three-argument constructor and only when it is not empty;
    ''' otherwise it stays Nothing, yet the print title and page still use it.
    ''' </summary>
    Private mStrDisp As String
    Private WithEvents docToPrint As New PrintDocument
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal bmpCurrFrame As Bitmap, ByVal icoFrm As Icon, ByVal strDispStr As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If (icoFrm IsNot Nothing) Then
            Me.Icon = icoFrm
        End If

        ' An empty caption leaves the designer's default window title in place.
        If strDispStr <> "" Then
            mStrDisp = strDispStr
            Me.Text = "Video Frame: " + mStrDisp
        End If

        picCurrentFrame.Image = bmpCurrFrame

    End Sub

    Private Sub document_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles docToPrint.PrintPage
        Using PrintFont As New Font("Arial", 15, _
          FontStyle.Regular)
            e.Graphics.DrawString(mStrDisp, PrintFont, Brushes.Black, 10, 10)
        End Using
        ' Drawn 30 units down so the frame sits below the 15-point caption drawn at (10, 10).
        e.Graphics.DrawImage(picCurrentFrame.Image, 10, 30)
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        docToPrint.DocumentName = "Printing Video Frame: " + mStrDisp
        pdPrintFrame.Document = docToPrint

        ' Printing starts only when the dialog is confirmed; cancelling prints nothing.
        If pdPrintFrame.ShowDialog() = DialogResult.OK Then
            pdPrintFrame.Document.Print()
        End If

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        sfdSaveFrame.Filter = "JPEG (*.jpg)|*.jpg|Bitmap (*.bmp)|*.bmp|PNG (*.png)|*.png"

        Dim dlgResult As System.Windows.Forms.DialogResult = sfdSaveFrame.ShowDialog()
        If (dlgResult = DialogResult.OK) Then
            ' FilterIndex counts from 1 in filter-string order: 1 is JPEG, 2 is BMP and 3 is PNG.
            Select Case sfdSaveFrame.FilterIndex
                Case 1
                    saveImageToFile(sfdSaveFrame.FileName, Drawing.Imaging.ImageFormat.Jpeg)
                Case 2
                    saveImageToFile(sfdSaveFrame.FileName, Drawing.Imaging.ImageFormat.Bmp)
                Case 3
                    saveImageToFile(sfdSaveFrame.FileName, Drawing.Imaging.ImageFormat.Png)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Any exception from Save shows a message and becomes a False result.
    ''' </summary>
    Private Function saveImageToFile(ByVal sNewFile As String, ByVal saveFormat As Drawing.Imaging.ImageFormat) As Boolean

        Try
            ' The format comes from the selected filter, not from the extension typed in the file
            ' name.
            picCurrentFrame.Image.Save(sNewFile, saveFormat)
            saveImageToFile = True
        Catch
            MessageBox.Show("The frame could not be saved.")
            saveImageToFile = False
        End Try

    End Function


End Class
