''' <summary>
''' Conditions screen: the date range and the stores as gudt項目Data(1) says. F12 loads gdtbMain,
''' gdtbTenpoTotal and gdtbBumonTotal for that choice and opens the SK5011 screen.
''' </summary>
Public Class mFrmプリント範囲
    Const C_F終了 As Integer = 1
    Const C_F実行 As Integer = 12
    ''' <summary>
    ''' C_店舗 is the index of the store condition item in gudt項目Data.
    ''' </summary>
    Const C_店舗 As Integer = 1

    ''' <summary>
    ''' Sums over the range per store and department, with the stock of the To date.
    ''' </summary>
    Const C_SQL集計 As String = "SELECT TENPO, BUMON, SUM(URIAGE) AS URIAGE, SUM(NEBIK) AS NEBIK, SUM(ZITU_URIAGE) AS ZITU_URIAGE," &
        " SUM(CASE WHEN YMD = @TO THEN ZAIKO ELSE 0 END) AS ZAIKO FROM T_BUMON_URIAGE" &
        " WHERE YMD BETWEEN @FROM AND @TO AND TENPO = ANY(@TENPO) GROUP BY TENPO, BUMON"

    ''' <summary>
    ''' Created along with this form, so the store list is loaded once. Its ticks persist across
    ''' dialog opens and across sub実行 runs, which also write to them.
    ''' </summary>
    Public gFrm店舗選択 As New mFrm店舗選択

    Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            ' Maps F1 through F24 to 1 through 24; for example, F12 gives 12, which is C_F実行.
            Call CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If
    End Sub

    ''' <summary>
    ''' Header, keys and the store condition: none (LI_FLAGS0), the store selection (LI_FLAGS10/11),
    ''' or From (and To when mintToTxtFlag = LI_FLAGS1), fixed to the processing store unless
    ''' gintIni処理店舗 is 99999.
    ''' </summary>
    Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call gSubヘッダー設定(CntHP)
        CntFP.mcntFP_Init()
        Call gSubキー設定(CntFP, C_F終了, "終了", Color.LightCoral, Color.Black)
        Call gSubキー設定(CntFP, C_F実行, "実行", gcolB表示, gcolF表示)
        Call CntFP.cntsubFP_Disp(LO1)

        ' Both dates default to today, so pressing F12 right away covers just today.
        txt年月日３From.Text = Today.ToString("yyyy/MM/dd")
        txt年月日３To.Text = txt年月日３From.Text

        Select Case gudt項目Data(C_店舗).mintFlag
            Case LI_FLAGS0
                lbl店舗.Visible = False
                txt店舗From.Visible = False
                lbl店舗NmFrom.Visible = False
            Case LI_FLAGS10, LI_FLAGS11
                txt店舗From.Visible = False
                lbl店舗NmFrom.Left = txt店舗From.Left
                ' In the selection modes, the name label takes the text box's place and stretches
                ' to 6 pixels short of the button, to hold the comma list of chosen store names.
                lbl店舗NmFrom.Width = btn店舗選択.Left - lbl店舗NmFrom.Left - 6
            Case Else
                ' 99999 means any store may be chosen. Otherwise From is fixed to the processing
                ' store and both boxes are locked.
                If gintIni処理店舗 <> 99999 Then
                    txt店舗From.Text = Format$(gintIni処理店舗, "####0")
                    txt店舗From.ReadOnly = True
                    txt店舗To.ReadOnly = True
                End If
        End Select
        btn店舗選択.Visible = gudt項目Data(C_店舗).mintFlag = LI_FLAGS10 Or gudt項目Data(C_店舗).mintFlag = LI_FLAGS11
        ' To is shown only with From and only when mintToTxtFlag is LI_FLAGS1. When To is hidden,
        ' sub実行 uses From for both ends.
        txt店舗To.Visible = txt店舗From.Visible And gudt項目Data(C_店舗).mintToTxtFlag = LI_FLAGS1
        lbl店舗NmTo.Visible = txt店舗To.Visible
    End Sub

    Private Sub txt店舗From_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt店舗From.TextChanged
        ' Non-numeric text blanks the name instead of reaching the CInt in gFnc店舗名称取得. Each change
        ' runs one query.
        lbl店舗NmFrom.Text = If(IsNumeric(txt店舗From.Text), gFnc店舗名称取得(txt店舗From.Text), "")
        ' While From is read-only, To follows it, so the range is that one store.
        If txt店舗From.ReadOnly Then txt店舗To.Text = txt店舗From.Text
    End Sub

    Private Sub txt店舗To_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt店舗To.TextChanged
        lbl店舗NmTo.Text = If(IsNumeric(txt店舗To.Text), gFnc店舗名称取得(txt店舗To.Text), "")
    End Sub

    Private Sub btn店舗選択_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn店舗選択.Click
        Dim strTenpoNm As String = ""
        ' The same instance is reused, so it opens with the current ticks. The label is rebuilt
        ' from the ticks whether the dialog ended with 確定 or 戻る.
        gFrm店舗選択.ShowDialog()
        For intI As Integer = 0 To gFrm店舗選択.mintTenpo_Max - 1
            If gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL Then
                ' Names are trimmed and joined with a trailing comma, for example "A,B,".
                strTenpoNm = strTenpoNm & gFrm店舗選択.mudtTENPO_SET(intI).strTNM.Trim & ","
            End If
        Next
        lbl店舗NmFrom.Text = strTenpoNm
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case C_F終了
                Me.Close()
            Case C_F実行
                Call sub実行()
        End Select
    End Sub

    ''' <summary>
    ''' Checks the dates, marks the chosen stores in gFrm店舗選択 (all of them for LI_FLAGS0, the
    ''' From to To range for the single modes), loads the three tables and shows the SK5011 screen.
    ''' </summary>
    Private Sub sub実行()
        Dim dtmFrom As Date
        Dim dtmTo As Date
        Dim lstTenpo As New List(Of Integer)
        ' Val gives 0 for empty or non-numeric text.
        Dim intFrom As Integer = Val(txt店舗From.Text)
        Dim intTo As Integer = If(txt店舗To.Visible, Val(txt店舗To.Text), intFrom)

        ' Both dates must match yyyy/MM/dd. A From later than To is rejected, while equal dates
        ' are allowed.
        If Not Date.TryParseExact(txt年月日３From.Text, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, dtmFrom) _
            OrElse Not Date.TryParseExact(txt年月日３To.Text, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, dtmTo) _
            OrElse dtmFrom > dtmTo Then
            ''日付エラー
            Call gSubメッセージ(CntFP, 1)
            Exit Sub
        End If

        ' The loop runs over every store. LI_FLAGS0 ticks them all, and the selection modes keep
        ' the dialog's ticks.
        For intI As Integer = 0 To gFrm店舗選択.mintTenpo_Max - 1
            Select Case gudt項目Data(C_店舗).mintFlag
                Case LI_FLAGS0
                    gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True
                Case LI_FLAGS10, LI_FLAGS11
                Case Else
                    ' Inclusive range: From 100 and To 120 tick codes 100 through 120. This
                    ' overwrites the dialog's ticks, which it will show next time it opens.
                    gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = gFrm店舗選択.mudtTENPO_SET(intI).intCd >= intFrom And gFrm店舗選択.mudtTENPO_SET(intI).intCd <= intTo
            End Select
            If gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL Then
                lstTenpo.Add(gFrm店舗選択.mudtTENPO_SET(intI).intCd)
            End If
        Next

        ' Name and value pairs for gFncSQL. The codes go in as an integer array for ANY(@TENPO);
        ' an empty array matches no row, so it ends in the no-data message below.
        Dim objParam() As Object = {"FROM", dtmFrom, "TO", dtmTo, "TENPO", lstTenpo.ToArray()}
        gdtbMain = gFncSQL("SELECT * FROM (" & C_SQL集計 & ") M ORDER BY BUMON, TENPO", objParam)
        If gdtbMain.Rows.Count = 0 Then
            ''該当データ無し
            Call gSubメッセージ(CntFP, 20)
            Exit Sub
        End If
        ' The GROUP BY makes each store and department pair unique, so the pair can serve as the
        ' key for Rows.Find.
        gdtbMain.PrimaryKey = {gdtbMain.Columns("TENPO"), gdtbMain.Columns("BUMON")}

        ' INDEX numbers the stores in code order starting at 2: the lowest code gets 2, the next
        ' 3. It is cast because ROW_NUMBER returns bigint.
        gdtbTenpoTotal = gFncSQL("SELECT TENPO, SUM(URIAGE) AS URIAGE, SUM(ZAIKO) AS ZAIKO," &
            " CAST(ROW_NUMBER() OVER (ORDER BY TENPO) + 1 AS integer) AS ""INDEX"" FROM (" & C_SQL集計 & ") M GROUP BY TENPO ORDER BY TENPO", objParam)
        gdtbTenpoTotal.PrimaryKey = {gdtbTenpoTotal.Columns("TENPO")}

        ' ROLLUP adds a grand-total row with a null BUMON. It becomes 9999, so it sorts after
        ' lower codes and can be keyed like the others.
        gdtbBumonTotal = gFncSQL("SELECT COALESCE(BUMON, 9999) AS BUMON, SUM(URIAGE) AS URIAGE, SUM(ZAIKO) AS ZAIKO" &
            " FROM (" & C_SQL集計 & ") M GROUP BY ROLLUP(BUMON) ORDER BY 1", objParam)
        gdtbBumonTotal.PrimaryKey = {gdtbBumonTotal.Columns("BUMON")}

        CntFP.mcntFPstrMsg = ""
        ' Clears any earlier message from the key panel before the result screen opens.
        Call CntFP.cntsubFP_Disp(LO5)
        Using frm As New mFrmSK5011_ｱｲﾃﾑ別店別売上在庫
            frm.ShowDialog()
        End Using
    End Sub
End Class
