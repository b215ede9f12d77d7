<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmプリント範囲
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CntHP = New cntHaedPanel.cntHeadPanel
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.lbl年月日 = New System.Windows.Forms.Label
        Me.txt年月日３From = New System.Windows.Forms.TextBox
        Me.lbl年月日間 = New System.Windows.Forms.Label
        Me.txt年月日３To = New System.Windows.Forms.TextBox
        Me.lbl店舗 = New System.Windows.Forms.Label
        Me.txt店舗From = New System.Windows.Forms.TextBox
        Me.lbl店舗NmFrom = New System.Windows.Forms.Label
        Me.txt店舗To = New System.Windows.Forms.TextBox
        Me.lbl店舗NmTo = New System.Windows.Forms.Label
        Me.btn店舗選択 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1014, 101)
        Me.CntHP.TabStop = False
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 261)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1014, 99)
        Me.CntFP.TabStop = False
        '
        'lbl年月日
        '
        Me.lbl年月日.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lbl年月日.Location = New System.Drawing.Point(12, 120)
        Me.lbl年月日.Size = New System.Drawing.Size(150, 28)
        Me.lbl年月日.Text = "年月日:"
        Me.lbl年月日.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt年月日３From
        '
        Me.txt年月日３From.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!)
        Me.txt年月日３From.Location = New System.Drawing.Point(168, 120)
        Me.txt年月日３From.MaxLength = 10
        Me.txt年月日３From.Name = "txt年月日３From"
        Me.txt年月日３From.Size = New System.Drawing.Size(130, 26)
        Me.txt年月日３From.TabIndex = 0
        '
        'lbl年月日間
        '
        Me.lbl年月日間.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!)
        Me.lbl年月日間.Location = New System.Drawing.Point(304, 120)
        Me.lbl年月日間.Size = New System.Drawing.Size(30, 26)
        Me.lbl年月日間.Text = "～"
        '
        'txt年月日３To
        '
        Me.txt年月日３To.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!)
        Me.txt年月日３To.Location = New System.Drawing.Point(340, 120)
        Me.txt年月日３To.MaxLength = 10
        Me.txt年月日３To.Name = "txt年月日３To"
        Me.txt年月日３To.Size = New System.Drawing.Size(130, 26)
        Me.txt年月日３To.TabIndex = 1
        '
        'lbl店舗
        '
        Me.lbl店舗.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lbl店舗.Location = New System.Drawing.Point(12, 170)
        Me.lbl店舗.Size = New System.Drawing.Size(150, 28)
        Me.lbl店舗.Text = "店舗:"
        Me.lbl店舗.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt店舗From
        '
        Me.txt店舗From.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!)
        Me.txt店舗From.Location = New System.Drawing.Point(168, 170)
        Me.txt店舗From.MaxLength = 5
        Me.txt店舗From.Name = "txt店舗From"
        Me.txt店舗From.Size = New System.Drawing.Size(70, 26)
        Me.txt店舗From.TabIndex = 2
        '
        'lbl店舗NmFrom
        '
        Me.lbl店舗NmFrom.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.lbl店舗NmFrom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl店舗NmFrom.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!)
        Me.lbl店舗NmFrom.Location = New System.Drawing.Point(244, 170)
        Me.lbl店舗NmFrom.Name = "lbl店舗NmFrom"
        Me.lbl店舗NmFrom.Size = New System.Drawing.Size(250, 26)
        '
        'txt店舗To
        '
        Me.txt店舗To.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!)
        Me.txt店舗To.Location = New System.Drawing.Point(530, 170)
        Me.txt店舗To.MaxLength = 5
        Me.txt店舗To.Name = "txt店舗To"
        Me.txt店舗To.Size = New System.Drawing.Size(70, 26)
        Me.txt店舗To.TabIndex = 3
        '
        'lbl店舗NmTo
        '
        Me.lbl店舗NmTo.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.lbl店舗NmTo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl店舗NmTo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!)
        Me.lbl店舗NmTo.Location = New System.Drawing.Point(606, 170)
        Me.lbl店舗NmTo.Name = "lbl店舗NmTo"
        Me.lbl店舗NmTo.Size = New System.Drawing.Size(250, 26)
        '
        'btn店舗選択
        '
        Me.btn店舗選択.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.btn店舗選択.Location = New System.Drawing.Point(530, 165)
        Me.btn店舗選択.Name = "btn店舗選択"
        Me.btn店舗選択.Size = New System.Drawing.Size(120, 36)
        Me.btn店舗選択.TabIndex = 4
        Me.btn店舗選択.Text = "店舗選択"
        '
        'mFrmプリント範囲
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 360)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CntHP, Me.CntFP, Me.lbl年月日, Me.txt年月日３From, Me.lbl年月日間, Me.txt年月日３To, Me.lbl店舗, Me.txt店舗From, Me.lbl店舗NmFrom, Me.txt店舗To, Me.lbl店舗NmTo, Me.btn店舗選択})
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmプリント範囲"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SK5011 プリント範囲"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lbl年月日 As System.Windows.Forms.Label
    Public WithEvents txt年月日３From As System.Windows.Forms.TextBox
    Friend WithEvents lbl年月日間 As System.Windows.Forms.Label
    Public WithEvents txt年月日３To As System.Windows.Forms.TextBox
    Friend WithEvents lbl店舗 As System.Windows.Forms.Label
    Public WithEvents txt店舗From As System.Windows.Forms.TextBox
    Public WithEvents lbl店舗NmFrom As System.Windows.Forms.Label
    Public WithEvents txt店舗To As System.Windows.Forms.TextBox
    Public WithEvents lbl店舗NmTo As System.Windows.Forms.Label
    Friend WithEvents btn店舗選択 As System.Windows.Forms.Button
End Class
