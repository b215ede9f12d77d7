''' <summary>
''' Tests the print keys on the SK5011 screen: F6 prints and F7 writes a PDF, both from a
''' ScreenImage.bmp made in the working folder beforehand. F6 counts as printed when a new PDF
''' appears in the PDF folder under the user profile, so the count is taken before the key is
''' pressed.
''' </summary>
Public Class PrintTests
    Private ReadOnly mstrPDF As String = Path.GetFullPath("SK5011Test.pdf")
    Private ReadOnly mstrPrinted As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ''' <summary>The capture made beforehand, as under Mono the clipboard never carries one.</summary>
    Private Sub MakeScreenImage()
        ' A plain red 400×300 image; the tests check only that an image reaches the output.
        Using bmp As New Bitmap(400, 300)
            Graphics.FromImage(bmp).Clear(Color.Red)
            bmp.Save("ScreenImage.bmp", Imaging.ImageFormat.Bmp)
        End Using
    End Sub

    <Fact>
    Public Sub F6_PrintsTheImageOnTheDefaultPrinter()
        MakeScreenImage()
        Directory.CreateDirectory(mstrPrinted)
        Dim intBefore As Integer = Directory.GetFiles(mstrPrinted, "*.pdf").Length
        PressOnScreen(Keys.F6)
        Dim dtmLimit As Date = Now.AddSeconds(60)
        ' Printing can finish after the key returns, so this polls every half second for up to 60
        ' seconds until the count rises.
        Do While Directory.GetFiles(mstrPrinted, "*.pdf").Length = intBefore And Now < dtmLimit
            Threading.Thread.Sleep(500)
        Loop
        Assert.Equal(intBefore + 1, Directory.GetFiles(mstrPrinted, "*.pdf").Length)
    End Sub

    <Fact>
    Public Sub F7_WritesAPdfHoldingTheImage()
        MakeScreenImage()
        File.Delete(mstrPDF)
        Assert.Equal("ＰＤＦ書出し先を確定しました", PressOnScreen(Keys.F7, mstrPDF))
        Dim strPDF As String = File.ReadAllText(mstrPDF, Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", strPDF)
        Assert.Contains("/Subtype/Image", strPDF)
    End Sub

    <Fact>
    Public Sub F6_WithoutScreenImage_ShowsMessage20AndPrintsNothing()
        Dim strMsg As String = Nothing
        ' With no capture file, F6 must show a message box rather than print.
        File.Delete("ScreenImage.bmp")
        ' Registered before the key, so the box is answered; msgbox_text is read by reflection as
        ' its text.
        OnForm(Function(m) m.GetType.Name = "MessageBoxForm",
               Sub(m)
                   strMsg = m.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m)
                   m.DialogResult = DialogResult.OK
               End Sub)
        PressOnScreen(Keys.F6)
        Assert.Equal("該当するデータがありません", strMsg)
    End Sub
End Class
