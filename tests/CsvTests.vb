''' <summary>
''' Tests F8's CSV export through PressOnScreen, which answers the save dialog with the given path
''' (empty means Cancel) and returns the message line. One test reads the file back as Shift-JIS;
''' the other checks that a locked file and a cancelled dialog both leave the file as it was.
''' </summary>
Public Class CsvTests
    Private ReadOnly mstrFile As String = Path.GetFullPath("SK5011Test.csv")

    <Fact>
    Public Sub F8_WritesTitleStoresColumnTitlesAndADepartmentALine()
        File.Delete(mstrFile)
        Assert.Equal("ＣＳＶ書出しが完了しました", PressOnScreen(Keys.F8, mstrFile))
        ' Each store adds five columns, with {0} as its name: sales, share, stock, share, turnover
        ' days.
        Dim strBlock As String = "{0}＿売上,{0}＿売上＿構成比,{0}＿在庫,{0}＿在庫＿構成比,{0}＿在庫回転日数,"
        Assert.Equal({"アイテム別店別売上在庫構成比(SK5011)", "", "店舗:本店 駅前店 郊外店 ",
                      "ｱｲﾃﾑ名称," & String.Format(strBlock, "本店") & String.Format(strBlock, "駅前店") & String.Format(strBlock, "郊外店"),
                      "食品,150000,51.72,360000,28.69,7.20,90000,51.43,180000,29.22,6.00,60000,63.16,140000,33.65,7.00,",
                      "衣料,60000,20.69,585000,46.61,29.25,40000,22.86,280000,45.45,21.00,20000,21.05,190000,45.67,28.50,",
                      "住居,60000,20.69,230000,18.33,11.50,30000,17.14,110000,17.86,11.00,15000,15.79,86000,20.67,17.20,",
                      "雑貨,20000,6.90,80000,6.37,12.00,15000,8.57,46000,7.47,9.20,0,0.00,0,0.00,0.00,"},
                     File.ReadAllLines(mstrFile, Text.Encoding.GetEncoding("shift_jis")))
    End Sub

    <Fact>
    Public Sub F8_FileInUseOrDialogCancelled_WritesNothing()
        File.WriteAllText(mstrFile, "in use")
        ' FileShare.None keeps the file locked while F8 runs.
        Using New FileStream(mstrFile, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Equal("ＣＳＶファイルは他で使用中です", PressOnScreen(Keys.F8, mstrFile))
        End Using
        ' An empty answer presses the dialog's Cancel.
        Assert.Equal("該当するデータがありません", PressOnScreen(Keys.F8, ""))
        Assert.Equal("in use", File.ReadAllText(mstrFile))
    End Sub
End Class
