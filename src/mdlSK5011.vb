''' <summary>
''' Globals of SK5011 and its start: settings from SK5011.ini, the common DB object, the program's
''' condition items, and the conditions screen.
''' </summary>
Public Module mdlSK5011
    ''' <summary>
    ''' Indexes of the header panel's fields and the layouts passed to cntsubFP_Disp.
    ''' </summary>
    Public Const LO As Integer = 0
    Public Const LO1 As Integer = 1
    Public Const LO2 As Integer = 2
    Public Const LO3 As Integer = 3
    Public Const LO4 As Integer = 4
    Public Const LO5 As Integer = 5
    Public Const LO6 As Integer = 6
    Public Const LO7 As Integer = 7
    Public Const LO8 As Integer = 8

    ''' <summary>
    ''' Values compared with M_KOUMOKU's FLAG and TOTXT_FLAG, and with gintPrintType.
    ''' </summary>
    Public Const LI_FLAGS0 As Integer = 0
    Public Const LI_FLAGS1 As Integer = 1
    Public Const LI_FLAGS2 As Integer = 2
    Public Const LI_FLAGS3 As Integer = 3
    Public Const LI_FLAGS10 As Integer = 10
    Public Const LI_FLAGS11 As Integer = 11

    ''ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>One condition item of the program (M_KOUMOKU).</summary>
    Public Structure 項目Data
        Public mstrMemo1 As String
        Public mintFlag As Integer
        Public mintToTxtFlag As Integer
    End Structure

    ''' <summary>
    ''' Indexed by KOUMOKU_NO: item 0 gives the header title and item 1 the store condition. Numbers
    ''' with no row keep default values.
    ''' </summary>
    Public gudt項目Data() As 項目Data
    Public gHeaderTitle As String
    Public gstrName As String
    Public gstrVER As String
    Public gstrPGMID As String = "SK5011"
    ''' <summary>
    ''' Chooses the output in mFrmRptPrint; the default 0 matches none of its cases.
    ''' </summary>
    Public gintPrintType As Integer

    ''SK5011.ini
    Public gintIni店舗 As Integer
    Public gintIni端末 As Integer
    Public glngIni担当者 As Long
    Public gintIni処理店舗 As Integer
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gstrIniPDF_PATH As String
    Public gstrIniDB As String

    Public gdtbMain As DataTable
    Public gdtbTenpoTotal As DataTable
    Public gdtbBumonTotal As DataTable

    Public gobjCommDB As CommDB.clsCommDB
    Public gFrmプリント範囲 As mFrmプリント範囲

    Public Sub Main()
        Dim dicIni As New Dictionary(Of String, String)
        Dim strLine As String

        ''設定読込
        For Each strLine In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SK5011.ini"))
            ' Lines without "=" or starting with ";" are skipped. Each line splits at its first
            ' "=" and both sides are trimmed, so a value such as a connection string keeps any
            ' later "=". A repeated key keeps its last value, and a missing key throws at its read
            ' below.
            If strLine.Contains("=") And Not strLine.StartsWith(";") Then
                dicIni(strLine.Substring(0, strLine.IndexOf("=")).Trim) = strLine.Substring(strLine.IndexOf("=") + 1).Trim
            End If
        Next
        gintIni店舗 = CInt(dicIni("TENPO"))
        gintIni端末 = CInt(dicIni("TANMATSU"))
        glngIni担当者 = CLng(dicIni("TANTO"))
        gintIni処理店舗 = CInt(dicIni("SHORI_TENPO"))
        gstrIniCSV_WRITE_PATH = dicIni("CSV_PATH")
        gintIniCSV_WRITE_Last = CInt(dicIni("CSV_LAST"))
        gstrIniCSV_WRITE_PATHLast = dicIni("CSV_PATH_LAST")
        gstrIniPDF_PATH = dicIni("PDF_PATH")
        gstrIniDB = dicIni("DB")

        ' gstrIniDB must be set before any gFncSQL call, and gobjCommDB before any message is
        ' read.
        gobjCommDB = New CommDB.clsCommDB(gstrIniDB)
        gobjCommDB.gintSYS_TYPE = CInt(dicIni("SYS_TYPE"))
        gobjCommDB.gstrUSER_ID = dicIni("USER_ID")

        ''項目データ読込
        Dim dtb項目 As DataTable = gFncSQL("SELECT KOUMOKU_NO, MEMO1, FLAG, TOTXT_FLAG FROM M_KOUMOKU WHERE PGMID = @PGMID ORDER BY KOUMOKU_NO", "PGMID", gstrPGMID)
        ' Sized by the highest KOUMOKU_NO so each number indexes its own element. If there are no
        ' rows, Compute returns DBNull and CInt throws.
        ReDim gudt項目Data(CInt(dtb項目.Compute("MAX(KOUMOKU_NO)", "")))
        For Each drw As DataRow In dtb項目.Rows
            gudt項目Data(drw("KOUMOKU_NO")).mstrMemo1 = drw("MEMO1")
            gudt項目Data(drw("KOUMOKU_NO")).mintFlag = drw("FLAG")
            gudt項目Data(drw("KOUMOKU_NO")).mintToTxtFlag = drw("TOTXT_FLAG")
        Next

        gstrName = GetType(mdlSK5011).Assembly.GetName().Name
        gstrVER = "Ver." & GetType(mdlSK5011).Assembly.GetName().Version.ToString(3)

        gFrmプリント範囲 = New mFrmプリント範囲
        ' Runs until the conditions screen closes.
        Application.Run(gFrmプリント範囲)
    End Sub

    ''' <summary>
    ''' Runs a query with parameters given as name, value pairs and returns its rows.
    ''' </summary>
    Public Function gFncSQL(ByVal strSQL As String, ByVal ParamArray objParam() As Object) As DataTable
        Dim dtb As New DataTable
        ' Each call uses its own connection, which Fill opens and closes.
        Using con As New Npgsql.NpgsqlConnection(gstrIniDB)
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, con)
                ' Names are at even indexes and values follow them, so an odd count runs past the
                ' array's end.
                For intI As Integer = 0 To objParam.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(objParam(intI), objParam(intI + 1))
                Next
                Using adp As New Npgsql.NpgsqlDataAdapter(cmd)
                    adp.Fill(dtb)
                End Using
            End Using
        End Using
        Return dtb
    End Function

    Public Function gFnc店舗名称取得(ByVal objTenpo As Object) As String
        Dim dtb As DataTable = gFncSQL("SELECT TENPO_NM FROM M_TENPO WHERE TENPO = @TENPO", "TENPO", CInt(objTenpo))
        ' The first column of the first row, or "" for an unknown code. CInt above throws for
        ' non-numeric input.
        Return If(dtb.Rows.Count = 0, "", dtb.Rows(0)(0))
    End Function

    Public Function gFnc部門名称取得(ByVal objBumon As Object) As String
        Dim dtb As DataTable = gFncSQL("SELECT BUMON_NM FROM M_BUMON WHERE BUMON = @BUMON", "BUMON", CInt(objBumon))
        Return If(dtb.Rows.Count = 0, "", dtb.Rows(0)(0))
    End Function

    ''' <summary>Header panel of the program's forms: title, program name, version, store, terminal, staff.</summary>
    Public Sub gSubヘッダー設定(ByVal cnt As cntHaedPanel.cntHeadPanel)
        cnt.mcntHP_Init()
        ' TrimEnd drops trailing spaces from the memo.
        cnt.mcntHP_NAME(LO) = gudt項目Data(0).mstrMemo1.TrimEnd()
        cnt.mcntHP_NAME(LO1) = gstrName
        cnt.mcntHP_NAME(LO2) = gstrVER
        cnt.mcntHP_NAME(LO3) = "店舗番号:"
        ' "####0" prints at least one digit with no grouping: 0 gives "0" and 12345 gives "12345".
        cnt.mcntHP_NAME(LO4) = Format$(gintIni店舗, "####0")
        cnt.mcntHP_NAME(LO5) = "端末番号:"
        cnt.mcntHP_NAME(LO6) = Format$(gintIni端末, "####0")
        cnt.mcntHP_NAME(LO7) = "担当者:"
        cnt.mcntHP_NAME(LO8) = Format$(glngIni担当者, "####0")
        cnt.mcntHP_Disp()
    End Sub

    ''' <summary>Enables function key intKey with its caption and colours.</summary>
    Public Sub gSubキー設定(ByVal cnt As cntFkeyPanel.cntFkeyPanel, ByVal intKey As Integer, ByVal strName As String, ByVal colB As Color, ByVal colF As Color)
        cnt.mcntFPintF_FUNC(intKey) = True
        ' Key 12 gets the caption "F12".
        cnt.mcntFPstrL_NAME(intKey) = "F" & intKey
        cnt.mcntFPstrB_NAME(intKey) = strName
        cnt.mcntFPcolBColor(intKey) = colB
        cnt.mcntFPcolFColor(intKey) = colF
    End Sub

    ''' <summary>Shows message intNo on the key panel's message line.</summary>
    Public Sub gSubメッセージ(ByVal cnt As cntFkeyPanel.cntFkeyPanel, ByVal intNo As Integer)
        ' Using the same number for both bounds picks exactly that message. If none is found, the
        ' old message text stays but is still redrawn.
        If gobjCommDB.FncGET_MSG(intNo, intNo) Then
            cnt.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        Call cnt.cntsubFP_Disp(LO5)
    End Sub
End Module
