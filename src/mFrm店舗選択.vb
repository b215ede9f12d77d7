''' <summary>
''' Store selection: the stores of the store master, each with a tick. F12 確定 keeps the ticks in
''' mudtTENPO_SET, F1 戻る leaves them as they were.
''' </summary>
Public Class mFrm店舗選択
    Const C_F戻る As Integer = 1
    Const C_F確定 As Integer = 12

    ''' <summary>
    ''' One store: its code, its name and whether it is ticked.
    ''' </summary>
    Public Structure TENPO_SET
        Public intCd As Integer
        Public strTNM As String
        Public blnTSEL As Boolean
    End Structure

    Public mudtTENPO_SET() As TENPO_SET
    Public mintTenpo_Max As Integer

    Public Sub New()
        InitializeComponent()
        Dim dtb As DataTable = gFncSQL("SELECT TENPO, TENPO_NM FROM M_TENPO ORDER BY TENPO")
        mintTenpo_Max = dtb.Rows.Count
        ' ReDim with mintTenpo_Max makes one element more than there are stores. Every loop stops
        ' at mintTenpo_Max - 1, and with no stores the loops do nothing.
        ReDim mudtTENPO_SET(mintTenpo_Max)
        For intI As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(intI).intCd = dtb.Rows(intI)("TENPO")
            mudtTENPO_SET(intI).strTNM = dtb.Rows(intI)("TENPO_NM")
        Next
    End Sub

    Private Sub mFrm店舗選択_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            Call CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If
    End Sub

    Private Sub mFrm店舗選択_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires on hiding, so the panel and list are rebuilt only when the
        ' form is shown.
        If Not Visible Then Exit Sub
        Call gSubヘッダー設定(CntHP)
        CntFP.mcntFP_Init()
        Call gSubキー設定(CntFP, C_F戻る, "戻る", Color.LightCoral, Color.Black)
        Call gSubキー設定(CntFP, C_F確定, "確定", gcolB表示, gcolF表示)
        Call CntFP.cntsubFP_Disp(LO1)

        ' Refilled from the saved ticks, so changes left by 戻る are not kept on the next open.
        clb店舗.Items.Clear()
        For intI As Integer = 0 To mintTenpo_Max - 1
            clb店舗.Items.Add(Format$(mudtTENPO_SET(intI).intCd, "####0") & " " & mudtTENPO_SET(intI).strTNM.Trim, mudtTENPO_SET(intI).blnTSEL)
        Next
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        If e = C_F確定 Then
            For intI As Integer = 0 To mintTenpo_Max - 1
                ' List items line up with mudtTENPO_SET by index, because both are filled in the
                ' same order.
                mudtTENPO_SET(intI).blnTSEL = clb店舗.GetItemChecked(intI)
            Next
        End If
        ' Any other key is ignored.
        If e = C_F確定 Or e = C_F戻る Then Me.Close()
    End Sub
End Class
