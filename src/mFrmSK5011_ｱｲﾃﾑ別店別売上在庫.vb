''' <summary>
''' Shows sales and stock per item group (BUMON) and store (TENPO) in a grid, and prints it, saves
''' it as PDF or exports it as CSV. When the form is shown it sets up the header and function-key
''' panels and lists the selected stores. It then fills the multi-row grid from gdtbMain: one
''' multi-row per BUMON, one column per store from gdtbTenpoTotal, a TTL column at the right and a
''' final TTL multi-row of store sums. Running sums, the current row and the CSV line buffer live in
''' fields shared by the fill and CSV helpers, so the helpers must be called in the order their
''' driving loops use. Both the display path and the CSV path replace the global gdtbMain with
''' re-sorted copies, and the CSV path also pads it with zero rows for missing store and BUMON
''' pairs.
''' </summary>
Public Class mFrmSK5011_ｱｲﾃﾑ別店別売上在庫
    '''コントロールパネル上ボタン押下定数
    Const C_F終了 As Integer = 1
    ''' <summary>
    ''' Function numbers as they arrive in CntFP_cntFkey_Down; the key-down handler maps F1 to F24
    ''' onto 1 to 24, so each value equals its F-key number.
    ''' </summary>
    Const C_F中止 As Integer = 3
    Const C_F印刷 As Integer = 5
    Const C_F即印刷 As Integer = 6
    Const C_FＰＤＦ As Integer = 7
    Const C_FＣＳＶ As Integer = 8
    Const C_F実行 As Integer = 12

    ''' <summary>
    ''' Index into gudt項目Data of the store-selection item whose flags decide how 店舗表示処理 builds the
    ''' store label.
    ''' </summary>
    Const C_店舗 As Integer = 1
    ''' <summary>
    ''' Column count of the grid template; the columns after the TTL column are removed when the
    ''' grid is filled.
    ''' </summary>
    Const C_MAX_列数 As Integer = 80

    ''' <summary>
    ''' Row positions inside each multi-row; the header row stays visible only on the first
    ''' multi-row, because later ones get height zero.
    ''' </summary>
    Const C_ﾍｯﾀﾞｰ行 = 0  ''ヘッダー
    Const C_売上行 = 1  ''売上
    Const C_売上_構成比行 = 2  ''売上構成比
    Const C_在庫行 = 3  ''在庫
    Const C_在庫_構成比行 = 4  ''在庫構成比
    Const C_在庫回転日数行 = 5  '' 在庫回転日数
    ''' <summary>
    ''' First grid column that holds store data; with 3 stores the store columns are 2, 3 and 4, and
    ''' TTL is column 5.
    ''' </summary>
    Const C_ﾃﾞｰﾀ開始位置 = 2  ''データ開始食い込み位置

#Region "クラス定数定義"

    ''' <summary>
    ''' Current gdtbTenpoTotal row, set by the header loop and by the TTL-row loop and read by
    ''' subﾃﾞｰﾀ設定＿Tenpo for its store lookup; mRow_Main is the current gdtbMain row that
    ''' subﾃﾞｰﾀ設定＿Normal reads.
    ''' </summary>
    Private mRow_TenpoTotal As DataRow
    Private mRow_Main As DataRow
    Private mRow_Work As DataRow
 
    ''' <summary>
    ''' Per-store sums of gdtbMain, filled after gdtbMain is sorted by TENPO, BUMON; index 0 is the
    ''' first TENPO in that order, and each new TENPO grows the arrays by one slot.
    ''' </summary>
    Private mdecTenpo_Uriage() As Decimal
    Private mdecTenpo_Zaiko() As Decimal
    Private mdecTenpo_Nebik() As Decimal
    Private mdecTenpo_Zitu_Uriage() As Decimal


    ''' <summary>
    ''' Sums for the BUMON group being read; subﾃﾞｰﾀ設定＿Bumon writes them to the TTL column, and the
    ''' caller resets them to zero at each break.
    ''' </summary>
    Private mdecBumon_Uriage As Decimal = 0
    Private mdecBumon_Zaiko As Decimal = 0
    Private mdecBumon_Nebik As Decimal = 0
    Private mdecBumon_Zitu_Uriage As Decimal = 0

    ''' <summary>
    ''' Sums over every gdtbMain row, used for the TTL cell of the final multi-row; only these
    ''' initializers set them to zero, so each form instance adds into them once.
    ''' </summary>
    Private mdecTtl_Uriage As Decimal = 0
    Private mdecTtl_Zaiko As Decimal = 0
    Private mdecTtl_Nebik As Decimal = 0
    Private mdecTtl_Zitu_Uriage As Decimal = 0

    ''' <summary>
    ''' Key of the current group; mintBumon_Key is the lookup key subﾃﾞｰﾀ設定＿Bumon uses in
    ''' gdtbBumonTotal.
    ''' </summary>
    Private mintBumon_Key As Integer = 0
    Private mintTenpo_Key As Integer = 0
    ''' <summary>
    ''' CSV line under construction; fncCSV_Write_Item clears it for each line, and subCSVﾃﾞｰﾀ作成
    ''' appends five fields per store.
    ''' </summary>
    Private mstrData As String

    ''' <summary>
    ''' Current gdtbMain row for CSV output, read by subCSVﾃﾞｰﾀ作成.
    ''' </summary>
    Private mRow_Csv As DataRow

#End Region

    ''' <summary>
    ''' Forwards any F1 to F24 press to the function-key panel as a number from 1 to 24 (F1 gives 1,
    ''' F8 gives 8), the same numbers as the C_F constants.
    ''' </summary>
    Private Sub mFrmSK5011_ｱｲﾃﾑ別店別売上在庫_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            Call CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the panels are set up first, then the store label, then the grid, which reads
    ''' gdtbMain, gdtbTenpoTotal and gdtbBumonTotal as already loaded.
    ''' </summary>
    Private Sub mFrmSK5011_ｱｲﾃﾑ別店別売上在庫_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ''ヘッダー部
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()

        ''***********************************************************
        ''コントロールパネル設定
        ''***********************************************************
        Me.CntHP.mcntHP_Init()

        ''タイトル１設定
        CntHP.mcntHP_NAME(LO) = gHeaderTitle
        ''タイトル２設定
        CntHP.mcntHP_NAME(LO1) = gstrName
        ''バージョン設定
        CntHP.mcntHP_NAME(LO2) = gstrVER

        ''店舗番号設定
        CntHP.mcntHP_NAME(LO3) = "店舗番号:"
        CntHP.mcntHP_NAME(LO4) = Format$(gintIni店舗, "####0")
        ''端末番号設定
        CntHP.mcntHP_NAME(LO5) = "端末番号:"
        CntHP.mcntHP_NAME(LO6) = Format$(gintIni端末, "####0")
        ''担当者番号設定
        CntHP.mcntHP_NAME(LO7) = "担当者:"
        CntHP.mcntHP_NAME(LO8) = Format$(glngIni担当者, "####0")

        CntHP.mcntHP_Disp()

        ''ファンクションキー表示
        Me.CntFP.mcntFP_Init()
        ''終了ボタン設定
        CntFP.mcntFPintF_FUNC(LO) = True
        ' F3 is labelled 中止 but its flag is set to False, unlike F1, F5, F6, F7 and F8, which are
        ' set to True.
        CntFP.mcntFPintF_FUNC(LO1) = True
        CntFP.mcntFPstrL_NAME(LO1) = "F" & LO1
        CntFP.mcntFPstrB_NAME(LO1) = "終了"
        CntFP.mcntFPcolBColor(LO1) = Color.LightCoral
        CntFP.mcntFPcolFColor(LO1) = Color.Black

        ''中断キー表示
        CntFP.mcntFPintF_FUNC(LO3) = False
        CntFP.mcntFPstrL_NAME(LO3) = "F" & LO3
        CntFP.mcntFPstrB_NAME(LO3) = "中止"
        CntFP.mcntFPcolBColor(LO3) = Color.LightPink
        CntFP.mcntFPcolFColor(LO3) = Color.Red

        ''印刷キー表示
        CntFP.mcntFPintF_FUNC(LO5) = True
        CntFP.mcntFPstrL_NAME(LO5) = "F" & LO5
        CntFP.mcntFPstrB_NAME(LO5) = "印刷"
        CntFP.mcntFPcolBColor(LO5) = gcolB表示
        CntFP.mcntFPcolFColor(LO5) = gcolF表示

        ''即印刷キー表示
        CntFP.mcntFPintF_FUNC(LO6) = True
        CntFP.mcntFPstrL_NAME(LO6) = "F" & LO6
        CntFP.mcntFPstrB_NAME(LO6) = "即印刷"
        CntFP.mcntFPcolBColor(LO6) = gcolB即印字
        CntFP.mcntFPcolFColor(LO6) = gcolF即印字

        ''ＰＤＦキー表示
        CntFP.mcntFPintF_FUNC(LO7) = True
        CntFP.mcntFPstrL_NAME(LO7) = "F" & LO7
        CntFP.mcntFPstrB_NAME(LO7) = "ＰＤＦ"
        CntFP.mcntFPcolBColor(LO7) = gcolBＰＤＦ
        CntFP.mcntFPcolFColor(LO7) = gcolFＰＤＦ

        ''ＣＳＶ書出キー表示
        CntFP.mcntFPintF_FUNC(LO8) = True
        CntFP.mcntFPstrL_NAME(LO8) = "F" & LO8
        CntFP.mcntFPstrB_NAME(LO8) = "ＣＳＶ"
        CntFP.mcntFPcolBColor(LO8) = gcolBＣＳＶ
        CntFP.mcntFPcolFColor(LO8) = gcolFＣＳＶ
        Call CntFP.cntsubFP_Disp(LO1)

        Call 店舗表示処理()
        Call ｱｲﾃﾑ別店別売上在庫表示処理()

    End Sub

    ''' <summary>
    ''' Builds the store label from the store-selection item. Flag LI_FLAGS0 leaves it empty.
    ''' LI_FLAGS10 or LI_FLAGS11 joins every store ticked on the store-selection form. Any other
    ''' flag copies the From name, or From～To when gintIni処理店舗 is 99999 and the To flag is
    ''' LI_FLAGS1.
    ''' </summary>
    Private Sub 店舗表示処理()
        Dim intI As Integer
        Dim strTenpoNm As String = ""

        If gudt項目Data(C_店舗).mintFlag = LI_FLAGS0 Then
        Else
            If gudt項目Data(C_店舗).mintFlag = LI_FLAGS10 Or gudt項目Data(C_店舗).mintFlag = LI_FLAGS11 Then
                ''明細_複数
                For intI = 0 To gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max - 1
                    ' Each selected name gets a trailing comma, so stores A and B give "A,B,".
                    If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                        strTenpoNm = strTenpoNm & gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).strTNM.Trim & ","
                    End If
                Next intI
            Else
                ''明細_単一
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(C_店舗).mintToTxtFlag = LI_FLAGS1 Then
                        strTenpoNm = strTenpoNm & gFrmプリント範囲.lbl店舗NmFrom.Text & "～" & gFrmプリント範囲.lbl店舗NmTo.Text
                    Else
                        strTenpoNm = strTenpoNm & gFrmプリント範囲.lbl店舗NmFrom.Text
                    End If
                Else
                    strTenpoNm = strTenpoNm & gFrmプリント範囲.lbl店舗NmFrom.Text
                End If
            End If
        End If
        lbl店舗NmFrom.Text = strTenpoNm
    End Sub
    ''' <summary>
    ''' Fills the grid in three passes. The header multi-row gets store names and TTL. gdtbMain,
    ''' read in BUMON groups, then fills one multi-row per BUMON: each row goes to the column given
    ''' by its store's INDEX in gdtbTenpoTotal, and the group sums go to the TTL column. Finally
    ''' gdtbMain is re-sorted by TENPO, BUMON, summed per store, and written as a last TTL
    ''' multi-row.
    ''' </summary>
    Private Sub ｱｲﾃﾑ別店別売上在庫表示処理()
        Dim intJ As Integer
        Dim intK As Integer
        Dim intL As Integer
        Dim intM As Integer
        Dim intN As Integer

        Dim objKeyMain(1) As Object
        Dim drFindMain As DataRow

        intK = 0

        ' Starts with one multi-row; one more is added at each BUMON break and one for the final
        ' TTL row.
        Me.mrs店別ｱｲﾃﾑ別売上在庫構成比.MaxMRows = 1
        'ﾍｯﾀﾞｰ設定
        intJ = 0  ''MROWS配列ITEM数
        intN = 0

        With mrs店別ｱｲﾃﾑ別売上在庫構成比

            ''再描画停止
            .Redraw = False
            ''消える設定（ﾛｰﾄﾞ時）
            .Visible = False

            ' A clone of the template loses every column from gdtbTenpoTotal.Rows.Count + 3 onward
            ' and is then assigned back; with 3 stores, columns 2 to 4 hold stores, 5 holds TTL,
            ' and removal starts at column 6.
            Dim new_tmpl As GrapeCity.Win.ElTabelle.Template
            ''ページモード終了
            ''テンプレートを複製
            new_tmpl = DirectCast(.Template.Clone(), GrapeCity.Win.ElTabelle.Template)
            ''不要項目削除
            new_tmpl.Cells.RemoveColumn(gdtbTenpoTotal.Rows.Count + C_ﾃﾞｰﾀ開始位置 + 1, C_MAX_列数 - gdtbTenpoTotal.Rows.Count + C_ﾃﾞｰﾀ開始位置 + 1, False)
            ''テンプレートセット
            .Template = new_tmpl

            ' Each array starts with one zero element, so the sums for the first store start from
            ' zero.
            ReDim mdecTenpo_Uriage(0)
            ReDim mdecTenpo_Zaiko(0)
            ReDim mdecTenpo_Nebik(0)
            ReDim mdecTenpo_Zitu_Uriage(0)

            ' Writes store names in gdtbTenpoTotal order into the header row of multi-row 0; intN
            ' walks the stores while intJ walks the columns.
            For intJ = C_ﾃﾞｰﾀ開始位置 To C_ﾃﾞｰﾀ開始位置 + gdtbTenpoTotal.Rows.Count - 1
                ''ブレイクの単位で処理を行える様にします。
                ''ブレイクが画面に納まら無い場合は処理を行わない

                If 78 < intJ Then
                    ' Columns above 78 are never written, so at most 77 stores get a header and
                    ' column 79 stays free for TTL.
                    Exit For
                End If


                ''項目を変更
                mRow_TenpoTotal = gdtbTenpoTotal.Rows(intN)
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intK)(intJ, C_ﾍｯﾀﾞｰ行).Text = gFnc店舗名称取得(mRow_TenpoTotal.Item("TENPO"))
                intN = intN + 1
            Next intJ

            ' After a full loop intJ is one past the last store column, so TTL lands right after
            ' the stores; after the early exit it is 79.
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intK)(intJ, C_ﾍｯﾀﾞｰ行).Text = "TTL"

            intK = 0
            intJ = 0
            intN = 0

            ' gdtbTenpoTotal is searched with a single TENPO value, so its primary key has one
            ' column.
            ReDim objKeyMain(0)


            ' Reads gdtbMain in its current order and breaks on BUMON, so the rows of one BUMON
            ' must be adjacent. intK is the multi-row of the current group and intN the next
            ' gdtbMain row. With an empty gdtbMain this loop never runs, and only the final TTL
            ' row is written.
            Do While (intN <> gdtbMain.Rows.Count)
                ' intL guards only the first row; later rows are loaded at the end of the inner
                ' loop.
                If intL = 0 Then
                    mRow_Main = gdtbMain.Rows(intN)
                    mintBumon_Key = mRow_Main.Item("BUMON")
                    mintTenpo_Key = mRow_Main.Item("TENPO")
                    intL = 1
                End If

                ' intJ does not pick the column here; it only limits one group to one more row
                ' than the store count. The column comes from INDEX.
                For intJ = C_ﾃﾞｰﾀ開始位置 To C_ﾃﾞｰﾀ開始位置 + gdtbTenpoTotal.Rows.Count
                    If intK > 0 Then
                        mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intK).SetRowHeight(C_ﾍｯﾀﾞｰ行, 0) ''ヘッダー行
                    End If

                    objKeyMain(0) = mRow_Main.Item("TENPO")
                    drFindMain = gdtbTenpoTotal.Rows.Find(objKeyMain)

                    ' A store missing from gdtbTenpoTotal gets no cell, but its values still go
                    ' into the BUMON sums and the grand sums below.
                    If drFindMain Is Nothing Then
                    Else
                        ''---------------------------------------------------
                        ''セット
                        ''---------------------------------------------------
                        Call subﾃﾞｰﾀ設定＿Normal(intK, drFindMain.Item("INDEX"))
                    End If
                    mdecBumon_Uriage = mdecBumon_Uriage + CDec(mRow_Main.Item("URIAGE"))
                    mdecBumon_Zaiko = mdecBumon_Zaiko + CDec(mRow_Main.Item("ZAIKO"))
                    mdecBumon_Nebik = mdecBumon_Nebik + CDec(mRow_Main.Item("NEBIK"))
                    mdecBumon_Zitu_Uriage = mdecBumon_Zitu_Uriage + CDec(mRow_Main.Item("ZITU_URIAGE"))

                    mdecTtl_Uriage = mdecTtl_Uriage + CDec(mRow_Main.Item("URIAGE"))
                    mdecTtl_Zaiko = mdecTtl_Zaiko + CDec(mRow_Main.Item("ZAIKO"))
                    mdecTtl_Nebik = mdecTtl_Nebik + CDec(mRow_Main.Item("NEBIK"))
                    mdecTtl_Zitu_Uriage = mdecTtl_Zitu_Uriage + CDec(mRow_Main.Item("ZITU_URIAGE"))

                    intN = intN + 1
                    ' At the last row the final group's sums are written and the loop ends without
                    ' advancing intK, so intK stays on the last BUMON multi-row.
                    If intN = gdtbMain.Rows.Count Then
                        '' 部門トータル
                        Call subﾃﾞｰﾀ設定＿Bumon(intK, C_ﾃﾞｰﾀ開始位置 + gdtbTenpoTotal.Rows.Count)
                        mdecBumon_Uriage = 0
                        mdecBumon_Zaiko = 0
                        mdecBumon_Nebik = 0
                        mdecBumon_Zitu_Uriage = 0

                        Exit Do
                    Else
                        ''次のデータ
                        mRow_Main = gdtbMain.Rows(intN)

                        ''完全ブレイク条件（号＿番号）
                        If mintBumon_Key <> CInt(mRow_Main.Item("BUMON")) Then
                            ' BUMON break: the finished group's sums go to the TTL column (2 +
                            ' store count) and are reset, and a multi-row is added. This runs
                            ' before mintBumon_Key moves on, so the lookup in gdtbBumonTotal uses
                            ' the finished group; the Exit For then leads to intK + 1.
                            Call subﾃﾞｰﾀ設定＿Bumon(intK, C_ﾃﾞｰﾀ開始位置 + gdtbTenpoTotal.Rows.Count)
                            mdecBumon_Uriage = 0
                            mdecBumon_Zaiko = 0
                            mdecBumon_Nebik = 0
                            mdecBumon_Zitu_Uriage = 0

                            mintBumon_Key = mRow_Main.Item("BUMON")
                            mrs店別ｱｲﾃﾑ別売上在庫構成比.MaxMRows = mrs店別ｱｲﾃﾑ別売上在庫構成比.MaxMRows + 1
                            Exit For
                        End If
                    End If
                Next intJ
                intK = intK + 1
            Loop

            ' Re-sorts gdtbMain by TENPO, BUMON into a fresh copy and replaces the global table
            ' with it, so later code, including the CSV path, starts from this order.
            Dim dvSort As DataView
            Dim strSort As String
            Dim drFindOrder As DataRowView
            Dim dtWork As DataTable

            strSort = "TENPO , BUMON "
            dvSort = gdtbMain.DefaultView
            dtWork = gdtbMain.Clone()

            dvSort.Sort = strSort
            For Each drFindOrder In dvSort
                dtWork.ImportRow(drFindOrder.Row)
            Next

            ' dtWork already holds copies made by ImportRow, so clearing the old table leaves the
            ' new one intact.
            gdtbMain.Clear()
            gdtbMain = dtWork

            intN = 0
            intL = 0
            intM = 0

            ' Sums each TENPO run into slot intM; intM rises by one at each new TENPO, so slot n
            ' is the n-th distinct store in ascending TENPO order. Example: rows for stores 10, 10
            ' and 20 give slot 0 as the sum of both store-10 rows and slot 1 as the store-20 row.
            Do While (intN <= gdtbMain.Rows.Count - 1)
                If intL = 0 Then
                    mRow_Main = gdtbMain.Rows(intN)
                    mintTenpo_Key = mRow_Main.Item("TENPO")
                    intL = 1
                End If

                If mintTenpo_Key = CInt(mRow_Main.Item("TENPO")) Then
                    mdecTenpo_Uriage(intM) = mdecTenpo_Uriage(intM) + CDec(mRow_Main.Item("URIAGE"))
                    mdecTenpo_Zaiko(intM) = mdecTenpo_Zaiko(intM) + CDec(mRow_Main.Item("ZAIKO"))
                    mdecTenpo_Nebik(intM) = mdecTenpo_Nebik(intM) + CDec(mRow_Main.Item("NEBIK"))
                    mdecTenpo_Zitu_Uriage(intM) = mdecTenpo_Zitu_Uriage(intM) + CDec(mRow_Main.Item("ZITU_URIAGE"))
                Else
                    ' A new TENPO grows the arrays with ReDim Preserve and starts the new slot
                    ' from this row's values instead of adding to it.
                    mintTenpo_Key = mRow_Main.Item("TENPO")

                    intM = intM + 1
                    ReDim Preserve mdecTenpo_Uriage(0 To intM)
                    ReDim Preserve mdecTenpo_Zaiko(0 To intM)
                    ReDim Preserve mdecTenpo_Nebik(0 To intM)
                    ReDim Preserve mdecTenpo_Zitu_Uriage(0 To intM)

                    mdecTenpo_Uriage(intM) = mRow_Main.Item("URIAGE")
                    mdecTenpo_Zaiko(intM) = mRow_Main.Item("ZAIKO")
                    mdecTenpo_Nebik(intM) = mRow_Main.Item("NEBIK")
                    mdecTenpo_Zitu_Uriage(intM) = mRow_Main.Item("ZITU_URIAGE")

                End If

                ' The next row is loaded here because the comparison above reads mRow_Main.
                intN = intN + 1
                If intN > gdtbMain.Rows.Count - 1 Then
                    Exit Do
                Else
                    mRow_Main = gdtbMain.Rows(intN)
                End If
            Loop

            ' The TTL multi-row sits right after the last BUMON multi-row.
            intM = 0
            intK = intK + 1

            ' '以下のコードを追加（Start）
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MaxMRows = mrs店別ｱｲﾃﾑ別売上在庫構成比.MaxMRows + 1
            ' '以下のコードを追加（End）

            For intJ = C_ﾃﾞｰﾀ開始位置 To C_ﾃﾞｰﾀ開始位置 + gdtbTenpoTotal.Rows.Count
                ' Each store column uses row intM of gdtbTenpoTotal together with array slot intM,
                ' so both must list stores in the same order. At the TTL column intM equals the
                ' store count, and mRow_TenpoTotal keeps the last store.
                If intM < gdtbTenpoTotal.Rows.Count Then
                    mRow_TenpoTotal = gdtbTenpoTotal.Rows(intM)
                End If
                Call subﾃﾞｰﾀ設定＿Tenpo(intK, intJ, intM)

                If intM < gdtbTenpoTotal.Rows.Count Then
                    intM = intM + 1
                End If
            Next intJ

            ' Hides the header row of the TTL multi-row, as for the BUMON multi-rows.
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intK).SetRowHeight(C_ﾍｯﾀﾞｰ行, 0) ''集計０行

            ''再描画開始
            .Redraw = True
            ''表示設定（ﾛｰﾄﾞ時）
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' F1 closes the form at once. Any other number first shows message 37. F5 and F6 capture the
    ''' screen and open the print form with print type LI_FLAGS1 or LI_FLAGS2. F7 captures the
    ''' screen, writes the PDF and opens the print form with LI_FLAGS3, but only on status
    ''' LI_FLAGS0. F8 runs the CSV export. frmPrint is created in every case and disposed at the end
    ''' when no branch has done so.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim frmPrint As mFrmRptPrint
        Dim intRet As Integer

        Select Case e
            Case C_F終了
                ''終了
                Me.Close()
                Exit Sub
            Case Else
        End Select

        ''印刷出力フォーム
        frmPrint = New mFrmRptPrint()

        ''''***********
        ''''** 印刷
        With gobjCommDB
            If .FncGET_MSG(37, 37) Then
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        Call Me.CntFP.cntsubFP_Disp(C_F印刷)
        ''''印刷形式設定
        Select Case e
            Case C_F印刷

                ' The screen image is saved before the print form opens.
                Call subScreenImage_Get()

                gintPrintType = LI_FLAGS1
                ''印刷出力フォーム表示
                frmPrint.ShowDialog()
                frmPrint.Dispose()
                frmPrint = Nothing

            Case C_F即印刷

                Call subScreenImage_Get()

                gintPrintType = LI_FLAGS2
                ''印刷出力フォーム表示
                frmPrint.ShowDialog()
                frmPrint.Dispose()
                frmPrint = Nothing

            Case C_FＰＤＦ

                Call subScreenImage_Get()

                ''結合中
                With gobjCommDB
                    If .FncGET_MSG(28, 28) Then
                        Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                Call Me.CntFP.cntsubFP_Disp(C_F印刷)
                ''PDFファイル作成呼び出し
                intRet = subPDFFile_Out()
                If intRet = LI_FLAGS0 Then
                    gintPrintType = LI_FLAGS3
                    ''印刷出力フォーム表示
                    frmPrint.ShowDialog()
                    frmPrint.Dispose()
                    frmPrint = Nothing
                End If

            Case C_FＣＳＶ
                ''CSV書込処理
                Call subＣＳＶ書出処理()
            Case Else
        End Select
        If frmPrint IsNot Nothing Then frmPrint.Dispose()
        e = 0
    End Sub
    Private Sub subScreenImage_Get()
        Dim bm As Bitmap

        ' Alt+Print Screen puts an image of the active window on the clipboard; SendWait returns
        ' after the keys are processed, so the clipboard can be read right after it.
        System.Windows.Forms.SendKeys.SendWait("%{PRTSC}")

        Dim data As IDataObject = Clipboard.GetDataObject()

        ' When the clipboard holds no bitmap, nothing is saved and no error is raised.
        If data IsNot Nothing AndAlso data.GetDataPresent(DataFormats.Bitmap) Then
            bm = data.GetData(DataFormats.Bitmap)
            ' gintSYS_TYPE 0 saves ScreenImage.bmp relative to the working directory; any other
            ' value saves it under LOCALUSER in a folder named after the user id.
            If gobjCommDB.gintSYS_TYPE = 0 Then
                bm.Save("ScreenImage.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
            Else
                bm.Save("LOCALUSER\" & gobjCommDB.gstrUSER_ID & "\ScreenImage.bmp", System.Drawing.Imaging.ImageFormat.Bmp)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the title, folder, file name and filters on gobjCommDB, lets pfcCSV_Write_Main pick the
    ''' file, and then acts on mintCSV_Write_Status. LI_FLAGS0 writes the header lines and then the
    ''' data lines; LI_FLAGS1 and LI_FLAGS2 show messages 21 and 22; any other value shows message
    ''' 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intCSV_Write_Status As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        Call Me.CntFP.cntsubFP_Disp(C_F印刷)

        ''CSVタイトル
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ''出力パス及びファイル名
        If gintIniCSV_WRITE_Last = LI_FLAGS1 Then
            ' With LI_FLAGS1 the export starts from the last used folder, which is stored again
            ' after a successful write.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' Full-width and half-width spaces are removed from the title, so the title "売上 在庫" with
        ' program id X gives "売上在庫_X.csv".
        gobjCommDB.mstrCSV_Write_Name = _
            Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

        '出力用ファィルフィルター
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"

        'CSVファイルチェック用
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()
        ''処理結果取得
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status

        ' The header lines and data lines are written only while each step succeeds; a failure
        ' stops the chain and no completion message is shown.
        If intCSV_Write_Status = LI_FLAGS0 Then
            ''ヘッダー部書込
            If fncCSV_Write_Head() = True Then
                ''明細部書込
                If fncCSV_Write_Item() = True Then
                    ''書込完了メッセージ
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    Call Me.CntFP.cntsubFP_Disp(C_F印刷)

                    ''CSVファイル出力後の状態保存
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intCSV_Write_Status = LI_FLAGS1 Then
            ''開けない（メモリー不足）メッセージ
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call Me.CntFP.cntsubFP_Disp(C_F印刷)

        ElseIf intCSV_Write_Status = LI_FLAGS2 Then
            ''ファイル書込中メッセージ
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call Me.CntFP.cntsubFP_Disp(C_F印刷)
        Else
            ''該当データ無しメッセージ
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call Me.CntFP.cntsubFP_Disp(C_F印刷)
        End If
    End Sub

    ''' <summary>
    ''' Writes the title line, the store line and the column-title line in that order, stopping at
    ''' the first failed write; only the first write passes False as the second argument.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strOutput As String = ""

        ' The title with all spaces removed, followed by the program id in parentheses and ending
        ' with CR LF.
        strOutput = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ''ﾌﾟﾛｸﾞﾗﾑ名＆ﾀｲﾄﾙ
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strOutput) = True Then
            If Me.fncCSV_Write_Title_Tenpo() = True Then
                ''見出し部
                If Me.fncCSV_Write_Title() = True Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            ''書き込みエラー
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists every store ticked on the store-selection form after the prefix 店舗:, each name
    ''' followed by a space.
    ''' </summary>
    Private Function fncCSV_Write_Title_Tenpo() As Boolean
        Dim intI As Integer
        Dim strData As String = ""
        Dim strTenpoNm As String = ""

        For intI = 0 To gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max - 1
            If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                strTenpoNm = strTenpoNm & gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).strTNM.Trim & " "
            End If
        Next intI

        strData = "店舗:" & strTenpoNm
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            ''書込み成功
            Return True
        Else
            ''書き込みエラー
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If

    End Function
    ''' <summary>
    ''' 列見出し出力
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncCSV_Write_Title() As Boolean
        Dim intI As Integer

        Dim strData As String = ""
        Dim drWork_Tenpo As DataRow = Nothing

        ' Header line: the name column, then five columns per store in gdtbTenpoTotal order,
        ' matching the five fields subCSVﾃﾞｰﾀ作成 writes per store; the line ends with a comma.
        strData = "ｱｲﾃﾑ名称,"
        For intI = 0 To gdtbTenpoTotal.Rows.Count - 1
            drWork_Tenpo = gdtbTenpoTotal.Rows(intI)
            strData = strData & gFnc店舗名称取得(drWork_Tenpo.Item("TENPO")) & "＿売上,"

            strData = strData & gFnc店舗名称取得(drWork_Tenpo.Item("TENPO")) & "＿売上＿構成比,"
            strData = strData & gFnc店舗名称取得(drWork_Tenpo.Item("TENPO")) & "＿在庫,"
            strData = strData & gFnc店舗名称取得(drWork_Tenpo.Item("TENPO")) & "＿在庫＿構成比,"
            strData = strData & gFnc店舗名称取得(drWork_Tenpo.Item("TENPO")) & "＿在庫回転日数,"
        Next

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            ''書込み成功
            Return True
        Else
            ''書き込みエラー
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes one CSV line per BUMON. gdtbMain is sorted by TENPO, BUMON, padded by subCSV出力用ﾃﾞｰﾀ作成
    ''' so that every BUMON has a row for every store, and left sorted by BUMON, TENPO. Each line
    ''' holds the BUMON name and then, for each store in ascending TENPO order, the five fields from
    ''' subCSVﾃﾞｰﾀ作成. Returns False and shows message 20 at the first failed write.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim intI As Integer
        Dim intCol As Integer
        Dim intBumonCD As Integer
        Dim intJ As Integer
        Dim intM As Integer

        intI = 0
        intCol = 0
        intBumonCD = 0
        intJ = 0

        ''プログレスバー設定
        gFrmプリント範囲.CntFP.mcntFPintPbar(LI_FLAGS0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(LI_FLAGS1) = intI

        '' 　店舗単位でソート
        Dim dvSort As DataView
        Dim strSort As String
        Dim drFindOrder As DataRowView
        Dim dtWork As DataTable

        strSort = "TENPO , BUMON "
        dvSort = gdtbMain.DefaultView
        dtWork = gdtbMain.Clone()

        dvSort.Sort = strSort
        For Each drFindOrder In dvSort
            dtWork.ImportRow(drFindOrder.Row)
        Next

        gdtbMain.Clear()
        gdtbMain = dtWork

        ''データ作成
        Call subCSV出力用ﾃﾞｰﾀ作成()

        ''明細データ設定
        Do While (intJ <> gdtbMain.Rows.Count)

            ''総件数をプログレスバーにセットする
            intI = intI + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(LI_FLAGS1) = intI
            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F即印刷)

            ''処理クリア
            mstrData = ""

            ' Only the first line loads its row here; after a BUMON break, the first row of the
            ' next line is already in mRow_Csv.
            If intCol = 0 Then
                mRow_Csv = gdtbMain.Rows(intJ)
                intBumonCD = mRow_Csv.Item("BUMON")
                intCol = 1
            End If

            mstrData = mstrData & gFnc部門名称取得(mRow_Csv.Item("BUMON")) & ","

            ' Appends the fields of at most 78 rows (intM 2 to 79) to one line, stopping early at
            ' the last row or when BUMON changes. Example: 3 stores and BUMON 1 and 2 give two
            ' lines, each holding a name and 15 fields.
            For intM = 2 To 79
                Call subCSVﾃﾞｰﾀ作成()
                intJ = intJ + 1
                If intJ = gdtbMain.Rows.Count Then
                    Exit For
                End If
                mRow_Csv = gdtbMain.Rows(intJ)

                ' intBumonCD moves to the new BUMON before the line is written, so the next Do
                ' pass starts the next group.
                If intBumonCD <> CInt(mRow_Csv.Item("BUMON")) Then
                    ''完全ブレイク条件（号＿番号）
                    intBumonCD = mRow_Csv.Item("BUMON")
                    Exit For
                End If
            Next
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, mstrData) = True Then
                ''書込み成功
            Else
                ''書き込みエラー
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                Return False
            End If
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Appends five fields for mRow_Csv: sales, sales share of the store total, stock, stock share
    ''' of the store total, and stock turnover days. Each share is value / store total * 100 with
    ''' two decimals, and is 0.00 when the store is missing from gdtbTenpoTotal or either value is
    ''' zero; 250 against 1000 gives 25.00.
    ''' </summary>
    Public Sub subCSVﾃﾞｰﾀ作成()
        ''金額の印字
        mstrData = mstrData & mRow_Csv.Item("URIAGE").ToString() & ","

        Dim objKeyTenpo(0) As Object
        Dim drFindWork_Tenpo As DataRow

        objKeyTenpo(0) = mRow_Csv.Item("TENPO")
        drFindWork_Tenpo = gdtbTenpoTotal.Rows.Find(objKeyTenpo)
        If drFindWork_Tenpo Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow_Csv.Item("URIAGE")) = 0 Or CDec(drFindWork_Tenpo.Item("URIAGE")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format$(((CDec(mRow_Csv.Item("URIAGE")) / CDec(drFindWork_Tenpo.Item("URIAGE"))) * 100), "###0.00") & ","
            End If
        End If

        ''金額の印字
        mstrData = mstrData & mRow_Csv.Item("ZAIKO").ToString() & ","

        objKeyTenpo(0) = mRow_Csv.Item("TENPO")
        drFindWork_Tenpo = gdtbTenpoTotal.Rows.Find(objKeyTenpo)
        If drFindWork_Tenpo Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ''在庫構成比
            If CDec(mRow_Csv.Item("ZAIKO")) = 0 Or CDec(drFindWork_Tenpo.Item("ZAIKO")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format$(((CDec(mRow_Csv.Item("ZAIKO")) / CDec(drFindWork_Tenpo.Item("ZAIKO"))) * 100), "###0.00") & ","
            End If
        End If

        Dim dtDateFrom As Date
        Dim dtDateTo As Date
        Dim lngDate_Count As Long
        lngDate_Count = 0

        ' The day count is read from the print-range form's date texts on every call and counts
        ' both ends, so an end date 29 days after the start gives 30.
        dtDateFrom = gFrmプリント範囲.txt年月日３From.Text
        dtDateTo = gFrmプリント範囲.txt年月日３To.Text
        lngDate_Count = DateDiff(DateInterval.Day, dtDateFrom, dtDateTo) + 1

        ' Turnover days = ZAIKO / (ZITU_URIAGE + NEBIK) * days, and 0.00 when the stock or the
        ' divisor is zero. Example: stock 600, 150 + 50 and 30 days give 600 / 200 * 30 = 90.00.
        If (CDec(mRow_Csv.Item("ZAIKO")) = 0 Or CDec(mRow_Csv.Item("ZITU_URIAGE")) + CDec(mRow_Csv.Item("NEBIK")) = 0) Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ''在庫回転日数
            mstrData = mstrData & Format$(CDec(mRow_Csv.Item("ZAIKO")) / _
                               (CDec(mRow_Csv.Item("ZITU_URIAGE")) + CDec(mRow_Csv.Item("NEBIK"))) * _
                               lngDate_Count, "###0.00") & ","


        End If

    End Sub

    ''' <summary>
    ''' Rebuilds gdtbMain so it holds exactly one row for each pair of a gdtbTenpoTotal store and a
    ''' gdtbBumonTotal BUMON other than 9999. Pairs with a gdtbMain row copy its four values, and
    ''' the others get zeros. gdtbMain rows whose pair is outside that grid are dropped. The result
    ''' is sorted by BUMON, TENPO and replaces gdtbMain.
    ''' </summary>
    Private Sub subCSV出力用ﾃﾞｰﾀ作成()
        Dim intI As Integer
        Dim intJ As Integer

        Dim dtWork_Key As DataTable
        Dim dtWork_Csv As DataTable
        Dim dtWork_Sort As DataTable
        Dim drWork As DataRow
        Dim drWork_Buf As DataRow
        Dim drWork_Tenpo As DataRow
        Dim drWork_Bumon As DataRow
        Dim objKeyMain(1) As Object

        Dim drFindItem As DataRow

        intI = 0
        intJ = 0

        ' Clone copies gdtbMain's schema, including the two-column primary key that Rows.Find on
        ' these tables needs.
        dtWork_Key = gdtbMain.Clone()
        dtWork_Csv = gdtbMain.Clone()

        ReDim objKeyMain(1)

        ''全データをループし、キー単位にデータの欠落をチェックする
        For intI = 0 To gdtbTenpoTotal.Rows.Count - 1
            drWork_Tenpo = gdtbTenpoTotal.Rows(intI)
            For intJ = 0 To gdtbBumonTotal.Rows.Count - 1
                drWork_Bumon = gdtbBumonTotal.Rows(intJ)

                If CInt(drWork_Bumon.Item("BUMON")) <> 9999 Then
                    objKeyMain(0) = drWork_Tenpo.Item("TENPO")
                    objKeyMain(1) = drWork_Bumon.Item("BUMON")

                    ' The key table starts empty, so this Find catches only a pair already added
                    ' here, such as a store listed twice in gdtbTenpoTotal.
                    drFindItem = dtWork_Key.Rows.Find(objKeyMain)

                    If drFindItem Is Nothing Then
                        drWork = dtWork_Key.NewRow
                        drWork.Item("TENPO") = drWork_Tenpo.Item("TENPO")
                        drWork.Item("BUMON") = drWork_Bumon.Item("BUMON")
                        drWork.Item("URIAGE") = 0
                        drWork.Item("ZAIKO") = 0
                        drWork.Item("NEBIK") = 0
                        drWork.Item("ZITU_URIAGE") = 0
                        dtWork_Key.Rows.Add(drWork)
                    End If
                End If
            Next
        Next

        '' '''' 店舗 部門 でソート
        Dim dvSort As DataView
        Dim strSort As String
        Dim drFindOrder As DataRowView
        Dim dtWork As DataTable
        ' Sorted into a fresh clone so that dtWork_Csv is built in TENPO, BUMON order.
        strSort = "TENPO , BUMON "
        dvSort = dtWork_Key.DefaultView
        dtWork = dtWork_Key.Clone()

        dvSort.Sort = strSort
        For Each drFindOrder In dvSort
            dtWork.ImportRow(drFindOrder.Row)
        Next

        dtWork_Key.Clear()
        dtWork_Key = dtWork


        For intI = 0 To dtWork_Key.Rows.Count - 1

            drWork_Buf = dtWork_Key.Rows(intI)

            objKeyMain(0) = drWork_Buf.Item("TENPO")
            objKeyMain(1) = drWork_Buf.Item("BUMON")

            ' gdtbMain here is the TENPO, BUMON copy made by fncCSV_Write_Item; a missing pair
            ' becomes a zero row, so each CSV line keeps one field group per store.
            drFindItem = gdtbMain.Rows.Find(objKeyMain)

            If drFindItem Is Nothing Then
                drWork = dtWork_Csv.NewRow
                drWork.Item("TENPO") = drWork_Buf.Item("TENPO")
                drWork.Item("BUMON") = drWork_Buf.Item("BUMON")
                drWork.Item("URIAGE") = 0
                drWork.Item("ZAIKO") = 0
                drWork.Item("NEBIK") = 0
                drWork.Item("ZITU_URIAGE") = 0
                dtWork_Csv.Rows.Add(drWork)
            Else
                drWork = dtWork_Csv.NewRow
                drWork.Item("TENPO") = drWork_Buf.Item("TENPO")
                drWork.Item("BUMON") = drWork_Buf.Item("BUMON")
                drWork.Item("URIAGE") = drFindItem.Item("URIAGE")
                drWork.Item("ZAIKO") = drFindItem.Item("ZAIKO")
                drWork.Item("NEBIK") = drFindItem.Item("NEBIK")
                drWork.Item("ZITU_URIAGE") = drFindItem.Item("ZITU_URIAGE")
                dtWork_Csv.Rows.Add(drWork)
            End If
        Next

        gdtbMain = dtWork_Csv

        ''''' '''' 部門 店舗でソート
        strSort = "BUMON , TENPO "
        ' Re-sorts by BUMON, TENPO so fncCSV_Write_Item can read one BUMON after another, with
        ' stores in ascending order inside each.
        dvSort = dtWork_Csv.DefaultView
        dtWork_Sort = dtWork_Csv.Clone()

        dvSort.Sort = strSort
        For Each drFindOrder In dvSort
            dtWork_Sort.ImportRow(drFindOrder.Row)
        Next

        ' This clears dtWork_Csv, which gdtbMain still points at. dtWork_Sort already holds copies
        ' from ImportRow.
        gdtbMain.Clear()
        gdtbMain = dtWork_Sort

    End Sub
    ''' <summary>
    ''' Reuses the file dialog of gobjCommDB with the PDF folder, name and filter. It reports status
    ''' LI_FLAGS0, LI_FLAGS1, LI_FLAGS2 or any other value with message 29, 21, 23 or 20, and
    ''' returns the status; the caller opens the print form only on LI_FLAGS0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intRet As Integer

        'CSVタイトル
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        ''出力パス及びファイル名
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        gobjCommDB.mstrCSV_Write_Name = _
            Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        '出力用ファィルフィルター
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"

        'CSVファイルチェック用
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()
        ''処理結果取得
        intRet = gobjCommDB.mintCSV_Write_Status

        If intRet = LI_FLAGS0 Then
            ''完了メッセージ
            With gobjCommDB
                If .FncGET_MSG(29, 29) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Call Me.CntFP.cntsubFP_Disp(C_F印刷)
            ''PDFファイル書込完了(02.12.12)
        ElseIf intRet = LI_FLAGS1 Then
            ''開けない（メモリー不足）メッセージ
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call Me.CntFP.cntsubFP_Disp(C_F印刷)

        ElseIf intRet = LI_FLAGS2 Then
            ''ファイル書込中メッセージ
            With gobjCommDB
                If .FncGET_MSG(23, 23) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Call Me.CntFP.cntsubFP_Disp(C_F印刷)
        Else
            ''該当データ無しメッセージ
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            Call Me.CntFP.cntsubFP_Disp(C_F印刷)
        End If
        Return intRet
    End Function
    ''' <summary>
    ''' Writes the current BUMON group's sums into column intJ (the TTL column) of multi-row intI.
    ''' Each share divides by that BUMON's row in gdtbBumonTotal, found by mintBumon_Key, so this
    ''' must run before the key moves on; turnover days use the group sums.
    ''' </summary>
    Private Sub subﾃﾞｰﾀ設定＿Bumon(ByVal intI As Integer, ByVal intJ As Integer)
        Dim objKeyTotal(0) As Object
        Dim drFindWork_Bumon As DataRow

        Dim dtDateFrom As Date
        Dim dtDateTo As Date
        Dim lngDate_Count As Long
        lngDate_Count = 0

        ''売上金額の印字
        mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_売上行).Value = mdecBumon_Uriage
        objKeyTotal(0) = mintBumon_Key
        drFindWork_Bumon = gdtbBumonTotal.Rows.Find(objKeyTotal)
        If drFindWork_Bumon Is Nothing Then
            ''0印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_売上_構成比行).Value = 0
        Else
            ' A zero sum, a zero total or a missing gdtbBumonTotal row gives 0 instead of a
            ' division; 300 against 1200 gives 25.
            If mdecBumon_Uriage = 0 Or CDec(drFindWork_Bumon.Item("URIAGE")) = 0 Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_売上_構成比行).Value = 0
            Else
                ''売上計割合
                mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_売上_構成比行).Value = (mdecBumon_Uriage / CDec(drFindWork_Bumon.Item("URIAGE"))) * 100
            End If
        End If

        ''在庫金額の印字
        mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_在庫行).Value = mdecBumon_Zaiko
        objKeyTotal(0) = mintBumon_Key
        drFindWork_Bumon = gdtbBumonTotal.Rows.Find(objKeyTotal)
        If drFindWork_Bumon Is Nothing Then
            ''0印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_在庫_構成比行).Value = 0
        Else
            If mdecBumon_Zaiko = 0 Or CDec(drFindWork_Bumon.Item("ZAIKO")) = 0 Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_在庫_構成比行).Value = 0
            Else
                ''在庫計割合
                mrs店別ｱｲﾃﾑ別売上在庫構成比.GetMRow(intI)(intJ, C_在庫_構成比行).Value = (mdecBumon_Zaiko / CDec(drFindWork_Bumon.Item("ZAIKO"))) * 100
            End If
        End If

        dtDateFrom = gFrmプリント範囲.txt年月日３From.Text
        dtDateTo = gFrmプリント範囲.txt年月日３To.Text
        lngDate_Count = DateDiff(DateInterval.Day, dtDateFrom, dtDateTo) + 1

        ' Zero stock or a zero (ZITU_URIAGE + NEBIK) sum gives 0; otherwise the cell is stock /
        ' divisor * the inclusive day count.
        If (mdecBumon_Zaiko = 0 Or mdecBumon_Zitu_Uriage + mdecBumon_Nebik = 0) Then
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = 0

        Else
            ''在庫回転日数
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = mdecBumon_Zaiko / _
                               (mdecBumon_Zitu_Uriage + mdecBumon_Nebik) * _
                               lngDate_Count
        End If
    End Sub
    ''' <summary>
    ''' Writes one gdtbMain row (mRow_Main) into column intJ of multi-row intI and sets that
    ''' multi-row's name cell from its BUMON. Shares divide by the store's totals in gdtbTenpoTotal;
    ''' turnover days divide stock by ZITU_URIAGE + NEBIK and scale the result by the inclusive day
    ''' count.
    ''' </summary>
    Private Sub subﾃﾞｰﾀ設定＿Normal(ByVal intI As Integer, ByVal intJ As Integer)
        Dim objKeyTotal(0) As Object
        Dim drFindWork_Tenpo As DataRow


        ''項目を変更
        mrs店別ｱｲﾃﾑ別売上在庫構成比(intI, "名称").Text = gFnc部門名称取得(mRow_Main.Item("BUMON"))


        Dim dtDateFrom As Date
        Dim dtDateTo As Date
        Dim lngDate_Count As Long
        lngDate_Count = 0
        ''売上金額の印字
        mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上行).Value = mRow_Main.Item("URIAGE")
        objKeyTotal(0) = mRow_Main.Item("TENPO")
        drFindWork_Tenpo = gdtbTenpoTotal.Rows.Find(objKeyTotal)
        If drFindWork_Tenpo Is Nothing Then
            ''0印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = 0
        Else
            ' Example: 250 out of a store total of 1000 gives 25; a zero on either side, or a
            ' store missing from gdtbTenpoTotal, gives 0.
            If CDec(mRow_Main.Item("URIAGE")) = 0 Or CDec(drFindWork_Tenpo.Item("URIAGE")) = 0 Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = 0
            Else
                ''売上計割合
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = (CDec(mRow_Main.Item("URIAGE")) / CDec(drFindWork_Tenpo.Item("URIAGE"))) * 100
            End If
        End If

        ''在庫金額の印字
        mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫行).Value = mRow_Main.Item("ZAIKO")
        objKeyTotal(0) = mRow_Main.Item("TENPO")
        drFindWork_Tenpo = gdtbTenpoTotal.Rows.Find(objKeyTotal)
        If drFindWork_Tenpo Is Nothing Then
            ''0印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = 0
        Else
            If CDec(mRow_Main.Item("ZAIKO")) = 0 Or CDec(drFindWork_Tenpo.Item("ZAIKO")) = 0 Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = 0
            Else
                ''在庫計割合
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = (CDec(mRow_Main.Item("ZAIKO")) / CDec(drFindWork_Tenpo.Item("ZAIKO"))) * 100
            End If
        End If

        dtDateFrom = gFrmプリント範囲.txt年月日３From.Text
        dtDateTo = gFrmプリント範囲.txt年月日３To.Text
        lngDate_Count = DateDiff(DateInterval.Day, dtDateFrom, dtDateTo) + 1
        If (CDec(mRow_Main.Item("ZAIKO")) = 0 Or CDec(mRow_Main.Item("ZITU_URIAGE")) + CDec(mRow_Main.Item("NEBIK")) = 0) Then
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = 0

        Else
            ''在庫回転日数
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = CDec(mRow_Main.Item("ZAIKO")) / _
                               (CDec(mRow_Main.Item("ZITU_URIAGE")) + CDec(mRow_Main.Item("NEBIK"))) * _
                               lngDate_Count
        End If

    End Sub
    ''' <summary>
    ''' Fills one column of the TTL multi-row intI and sets its name cell to TTL. At the TTL column
    ''' (2 + store count) it writes the grand sums, with shares against the gdtbBumonTotal row keyed
    ''' 9999. At a store column it writes array slot intK, with shares against the store in
    ''' mRow_TenpoTotal.
    ''' </summary>
    Private Sub subﾃﾞｰﾀ設定＿Tenpo(ByVal intI As Integer, ByVal intJ As Integer, ByVal intK As Integer)
        Dim objKeyTenpo_SUM(0) As Object
        Dim drFindWork As DataRow
        Dim objKey_Sum() As Object
        Dim drFindWork_TTL As DataRow
        ''データの抜け設定
        ReDim objKeyTenpo_SUM(0)
        ReDim objKey_Sum(0)

        ''データの抜け設定
        mrs店別ｱｲﾃﾑ別売上在庫構成比(intI, "名称").Text = "TTL"
        If intJ = C_ﾃﾞｰﾀ開始位置 + gdtbTenpoTotal.Rows.Count Then
            ''売上金額の印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上行).Value = mdecTtl_Uriage
            ' The gdtbBumonTotal row keyed 9999 is the denominator for the grand shares; when it
            ' is absent, both shares are 0.
            objKey_Sum(0) = 9999
            drFindWork_TTL = gdtbBumonTotal.Rows.Find(objKey_Sum)
            If drFindWork_TTL Is Nothing Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = 0
            Else
                If mdecTtl_Uriage = 0 Or CDec(drFindWork_TTL.Item("URIAGE")) = 0 Then
                    ''0印字
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = 0
                Else
                    ''売上計割合
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = (mdecTtl_Uriage / CDec(drFindWork_TTL.Item("URIAGE"))) * 100
                End If
            End If


            ''在庫金額の印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫行).Value = mdecTtl_Zaiko
            objKey_Sum(0) = 9999
            drFindWork_TTL = gdtbBumonTotal.Rows.Find(objKey_Sum)
            If drFindWork_TTL Is Nothing Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = 0
            Else
                If mdecTtl_Zaiko = 0 Or CDec(drFindWork_TTL.Item("ZAIKO")) = 0 Then
                    ''0印字
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = 0
                Else
                    ''在庫計割合
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = (mdecTtl_Zaiko / CDec(drFindWork_TTL.Item("ZAIKO"))) * 100
                End If
            End If


            Dim dtDateFrom As Date
            Dim dtDateTo As Date
            Dim lngDate_Count As Long
            lngDate_Count = 0

            dtDateFrom = gFrmプリント範囲.txt年月日３From.Text
            dtDateTo = gFrmプリント範囲.txt年月日３To.Text
            lngDate_Count = DateDiff(DateInterval.Day, dtDateFrom, dtDateTo) + 1

            If (mdecTtl_Zaiko = 0 Or mdecTtl_Zitu_Uriage + mdecTtl_Nebik = 0) Then
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = 0

            Else
                ''在庫回転日数
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = mdecTtl_Zaiko / _
                               (mdecTtl_Zitu_Uriage + mdecTtl_Nebik) * _
                               lngDate_Count
            End If

        Else
            ''売上金額の印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上行).Value = mdecTenpo_Uriage(intK)
            ' The share compares the summed array slot with the gdtbTenpoTotal row found by
            ' mRow_TenpoTotal's TENPO.
            objKeyTenpo_SUM(0) = mRow_TenpoTotal.Item("TENPO")
            drFindWork = gdtbTenpoTotal.Rows.Find(objKeyTenpo_SUM)
            If drFindWork Is Nothing Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = 0
            Else
                If mdecTenpo_Uriage(intK) = 0 Or CDec(drFindWork.Item("URIAGE")) = 0 Then
                    ''0印字
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = 0
                Else
                    ''売上計割合
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_売上_構成比行).Value = (mdecTenpo_Uriage(intK) / CDec(drFindWork.Item("URIAGE"))) * 100
                End If
            End If


            ''在庫金額の印字
            mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫行).Value = mdecTenpo_Zaiko(intK)
            objKeyTenpo_SUM(0) = mRow_TenpoTotal.Item("TENPO")
            drFindWork = gdtbTenpoTotal.Rows.Find(objKeyTenpo_SUM)
            If drFindWork Is Nothing Then
                ''0印字
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = 0
            Else
                If mdecTenpo_Zaiko(intK) = 0 Or CDec(drFindWork.Item("ZAIKO")) = 0 Then
                    ''0印字
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = 0
                Else
                    ''在庫計割合
                    mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫_構成比行).Value = (mdecTenpo_Zaiko(intK) / CDec(drFindWork.Item("ZAIKO"))) * 100
                End If
            End If


            Dim dtDateFrom As Date
            Dim dtDateTo As Date
            Dim lngDate_Count As Long
            lngDate_Count = 0
            dtDateFrom = gFrmプリント範囲.txt年月日３From.Text
            dtDateTo = gFrmプリント範囲.txt年月日３To.Text
            lngDate_Count = DateDiff(DateInterval.Day, dtDateFrom, dtDateTo) + 1
            ' Same guard and formula as the other turnover cells, applied to the store's summed
            ' ZAIKO, ZITU_URIAGE and NEBIK.
            If (mdecTenpo_Zaiko(intK) = 0 Or mdecTenpo_Zitu_Uriage(intK) + mdecTenpo_Nebik(intK) = 0) Then
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = 0

            Else
                ''在庫回転日数
                mrs店別ｱｲﾃﾑ別売上在庫構成比.MRows(intI)(intJ, C_在庫回転日数行).Value = mdecTenpo_Zaiko(intK) / _
                                   (mdecTenpo_Zitu_Uriage(intK) + mdecTenpo_Nebik(intK)) * _
                                   lngDate_Count
            End If

        End If
    End Sub


End Class
