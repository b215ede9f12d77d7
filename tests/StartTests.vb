''' <summary>
''' Runs the program to the conditions screen and, after F1 ends it, checks the header title and the
''' globals that start-up loaded from settings and condition items.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_LoadsSettingsAndConditionItems()
        Dim strTitle As String = Nothing
        Run(Sub(f) strTitle = f.CntHP.mcntHP_NAME(LO))
        Assert.Equal("アイテム別店別売上在庫構成比", strTitle)
        Assert.Equal(LI_FLAGS10, gudt項目Data(1).mintFlag)
        Assert.Equal(LI_FLAGS1, gudt項目Data(1).mintToTxtFlag)
        Assert.Equal(101, gintIni店舗)
        Assert.Equal(1001L, glngIni担当者)
        Assert.Equal(99999, gintIni処理店舗)
        Assert.Equal("user01", gobjCommDB.gstrUSER_ID)
        Assert.Equal("SK5011", gstrName)
    End Sub
End Class
