''' <summary>
''' Tests the F12 search on the conditions screen: Run starts the program, Execute fills the dates
''' and store ticks and presses F12, and OnForm watches for the SK5011 screen, closing it at once so
''' Run's F1 can end the program. The first test checks the three tables the search leaves behind;
''' the second checks the message line for each rejected input and that the screen never opened.
''' </summary>
Public Class ConditionTests
    <Fact>
    Public Sub F12_TwoStoresAndRange_LoadsTheThreeTables()
        Run(Sub(f)
                ' Registered before Execute, so the screen that F12 opens is caught and closed.
                OnForm(Of mFrmSK5011_ｱｲﾃﾑ別店別売上在庫)(Sub(s) s.Close())
                Execute(f, "2026/12/02", "2026/12/03", 101, 103)
            End Sub)
        ' Sums over 12/02 and 12/03, the stock of 12/03; store 103 has no 雑貨 (40).
        Assert.Equal(7, gdtbMain.Rows.Count)
        ' Find takes the key values in order, store then department.
        Dim drw As DataRow = gdtbMain.Rows.Find({101, 10})
        Assert.Equal({100000D, 4000D, 96000D, 360000D}, {drw("URIAGE"), drw("NEBIK"), drw("ZITU_URIAGE"), drw("ZAIKO")})
        Assert.Null(gdtbMain.Rows.Find({103, 40}))
        Assert.Equal({"101:190000:1255000:2", "103:61000:416000:3"},
                     gdtbTenpoTotal.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r("TENPO"), r("URIAGE"), r("ZAIKO"), r("INDEX"))))
        ' The 9999 row holds the all-department total: 140,000 + 42,000 + 54,000 + 15,000 =
        ' 251,000, the same as the store totals 190,000 + 61,000.
        Assert.Equal({"10:140000:500000", "20:42000:775000", "30:54000:316000", "40:15000:80000", "9999:251000:1671000"},
                     gdtbBumonTotal.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r("BUMON"), r("URIAGE"), r("ZAIKO"))))
    End Sub

    <Fact>
    Public Sub F12_EmptyWrongOrReversedDates_OrNoData_GiveAMessageAndOpenNothing()
        Dim blnOpened As Boolean
        Dim lstMsg As New List(Of String)
        Run(Sub(f)
                OnForm(Of mFrmSK5011_ｱｲﾃﾑ別店別売上在庫)(Sub(s)
                                                       blnOpened = True
                                                       s.Close()
                                                   End Sub)
                For Each strDates As String() In {({"", "2026/12/03"}), ({"2026/13/01", "2026/12/03"}), ({"2026/12/03", "2026/12/01"}), ({"2025/01/01", "2025/01/31"})}
                    ' Cleared each time, so each entry holds only its own F12's message.
                    f.CntFP.mcntFPstrMsg = ""
                    Execute(f, strDates(0), strDates(1), 101, 102)
                    lstMsg.Add(f.CntFP.mcntFPstrMsg)
                Next
            End Sub)
        Assert.False(blnOpened)
        Assert.Equal({"日付の入力に誤りがあります", "日付の入力に誤りがあります", "日付の入力に誤りがあります", "該当するデータがありません"}, lstMsg)
    End Sub
End Class
