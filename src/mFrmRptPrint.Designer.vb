<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmRptPrint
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
        Me.pdc印刷 = New System.Drawing.Printing.PrintDocument
        Me.lbl印刷中 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pdc印刷
        '
        Me.pdc印刷.DocumentName = "ScreenImage"
        Me.pdc印刷.DefaultPageSettings.Landscape = True
        '
        'lbl印刷中
        '
        Me.lbl印刷中.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl印刷中.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lbl印刷中.Text = "出力中"
        Me.lbl印刷中.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mFrmRptPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 100)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl印刷中)
        Me.Name = "mFrmRptPrint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SK5011 印刷"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pdc印刷 As System.Drawing.Printing.PrintDocument
    Friend WithEvents lbl印刷中 As System.Windows.Forms.Label
End Class
