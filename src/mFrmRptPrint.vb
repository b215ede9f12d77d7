''' <summary>
''' Outputs ScreenImage.bmp, where subScreenImage_Get writes it, as gintPrintType says: LI_FLAGS1
''' through the print dialog, LI_FLAGS2 straight to the default printer, LI_FLAGS3 as a PDF to
''' gobjCommDB.mstrCSV_Write_File_Name; each fitted to one page. Then it closes.
''' </summary>
Public Class mFrmRptPrint
    ''' <summary>
    ''' Set in the Shown handler before any printing, because the PrintPage handler draws from it.
    ''' It is disposed once output ends, which also releases the lock GDI+ holds on the image file.
    ''' </summary>
    Private mbmpImage As Bitmap

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim strFile As String = "ScreenImage.bmp"
        ' When gintSYS_TYPE is nonzero, the image is read from the user's own folder,
        ' LOCALUSER\<gstrUSER_ID>\ScreenImage.bmp, relative to the working directory.
        If gobjCommDB.gintSYS_TYPE <> 0 Then
            strFile = Path.Combine("LOCALUSER", gobjCommDB.gstrUSER_ID, strFile)
        End If

        If Not File.Exists(strFile) Then
            ''該当データ無しメッセージ
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
        Else
            mbmpImage = New Bitmap(strFile)
            ' Any other gintPrintType value, including the default 0, outputs nothing and just
            ' closes.
            Select Case gintPrintType
                Case LI_FLAGS1
                    Using dlg As New PrintDialog With {.Document = pdc印刷}
                        ' Cancelling the dialog skips printing.
                        If dlg.ShowDialog() = DialogResult.OK Then pdc印刷.Print()
                    End Using
                Case LI_FLAGS2
                    pdc印刷.Print()
                Case LI_FLAGS3
                    Call subPDF出力(strFile)
            End Select
            mbmpImage.Dispose()
        End If
        ' The form only carries the output, so it closes as soon as it is shown and done.
        Me.Close()
    End Sub

    ''' <summary>The image scaled to fit the page's margins, keeping its proportions.</summary>
    Private Sub pdc印刷_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdc印刷.PrintPage
        ' Example: margins of 650x1000 and an image of 1300x800 give ratios 0.5 and 1.25. The
        ' smaller one, 0.5, draws the image at 650x400 from the margins' top-left corner, so it is
        ' not centred.
        Dim dblRatio As Double = Math.Min(e.MarginBounds.Width / mbmpImage.Width, e.MarginBounds.Height / mbmpImage.Height)
        e.Graphics.DrawImage(mbmpImage, e.MarginBounds.X, e.MarginBounds.Y, CInt(mbmpImage.Width * dblRatio), CInt(mbmpImage.Height * dblRatio))
    End Sub

    Private Sub subPDF出力(ByVal strFile As String)
        Using doc As New PdfSharp.Pdf.PdfDocument
            Dim page As PdfSharp.Pdf.PdfPage = doc.AddPage()
            page.Orientation = PdfSharp.PageOrientation.Landscape
            Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page),
                  img As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromFile(strFile)
                ' One pixel counts as one point, with 36 points (half an inch) of margin on each
                ' side. For example, a page 842 points wide leaves 770, so a 1540-pixel-wide image
                ' gets a ratio of 0.5 if that is the smaller one.
                Dim dblRatio As Double = Math.Min((page.Width.Point - 72) / img.PixelWidth, (page.Height.Point - 72) / img.PixelHeight)
                gfx.DrawImage(img, 36, 36, img.PixelWidth * dblRatio, img.PixelHeight * dblRatio)
            End Using
            ' This form never sets the file name, so a name must already be chosen before it
            ' opens.
            doc.Save(gobjCommDB.mstrCSV_Write_File_Name)
        End Using
    End Sub
End Class
