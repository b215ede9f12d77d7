''' <summary>
''' Checks the SK5011 screen that OnScreen opens for stores 101 to 103 over three days. The first
''' test presses keys through OnKeyDown, as the keyboard would; the second copies the multi-row
''' sheet and the store label out, then checks them after the screen closes.
''' </summary>
Public Class ScreenTests
    <Fact>
    Public Sub FunctionKeys_F1ClosesThroughKeyDown_DisabledF3DoesNothing()
        Dim strMsg As String = Nothing
        Dim blnF3Enabled As Boolean = True
        Dim blnClosed As Boolean
        Dim blnClosedByF1 As Boolean
        OnScreen(Sub(s)
                     blnF3Enabled = s.CntFP.mcntFPintF_FUNC(3)
                     ' F3 is disabled, so pressing it must raise nothing and leave the message
                     ' line empty.
                     PressKey(s, Keys.F3)
                     strMsg = s.CntFP.mcntFPstrMsg
                     ' Hooked just before F1 and read right after it, so only F1's own close
                     ' counts, not the later Close in OnScreen's Finally.
                     AddHandler s.FormClosed, Sub() blnClosed = True
                     PressKey(s, Keys.F1)
                     blnClosedByF1 = blnClosed
                 End Sub)
        Assert.False(blnF3Enabled)
        Assert.Equal("", strMsg)
        Assert.True(blnClosedByF1)
    End Sub

    <Fact>
    Public Sub Sheet_DepartmentCellsTtlColumnAndTtlRecord_MatchTheSeed()
        Dim mrs As GrapeCity.Win.ElTabelle.MultiRowSheet = Nothing
        Dim strLabel As String = Nothing
        OnScreen(Sub(s)
                     mrs = s.mrs店別ｱｲﾃﾑ別売上在庫構成比
                     strLabel = s.lbl店舗NmFrom.Text
                 End Sub)
        Assert.Equal("本店,駅前店,郊外店,", strLabel)
        Assert.Equal(5, mrs.MaxMRows)
        ' Row 0 holds captions: column 2 the first store, column 5 the TTL column.
        Assert.Equal("本店", mrs.MRows(0)(2, 0).Text)
        Assert.Equal("TTL", mrs.MRows(0)(5, 0).Text)
        ' 食品 at 本店: sales 150,000 of the store's 290,000, stock 360,000 of 1,255,000 on the To
        ' date, turnover 360,000 / (144,000 + 6,000) × 3 days.
        Assert.Equal("食品", mrs(0, "名称").Text)
        ' Rows 1 to 5: sales, sales share (150,000 / 290,000 = 51.72%), stock, stock share
        ' (360,000 / 1,255,000 = 28.69%), turnover days.
        Assert.Equal({"150,000", "51.72", "360,000", "28.69", "7.20"}, {1, 2, 3, 4, 5}.Select(Function(r) mrs.MRows(0)(2, r).Text))
        ' TTL column of 食品: 300,000 sold, 680,000 in stock, 680,000 / 300,000 × 3.
        Assert.Equal({"300,000", "100.00", "680,000", "100.00", "6.80"}, {1, 2, 3, 4, 5}.Select(Function(r) mrs.MRows(0)(5, r).Text))
        ' TTL record: 本店's totals, and the grand total 560,000 / 2,287,000.
        Assert.Equal("TTL", mrs(4, "名称").Text)
        ' Turnover 1,255,000 / 290,000 × 3 = 12.98.
        Assert.Equal({"290,000", "100.00", "1,255,000", "100.00", "12.98"}, {1, 2, 3, 4, 5}.Select(Function(r) mrs.MRows(4)(2, r).Text))
        ' Turnover 2,287,000 / 560,000 × 3 = 12.25.
        Assert.Equal({"560,000", "100.00", "2,287,000", "100.00", "12.25"}, {1, 2, 3, 4, 5}.Select(Function(r) mrs.MRows(4)(5, r).Text))
    End Sub
End Class
