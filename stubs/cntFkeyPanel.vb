' Stand-in for the maker's function-key panel control, which can't be had: keys F1 to F12 with a
' label, a caption, colours and an enabled flag, a message line and a progress bar.
Namespace cntFkeyPanel
    Public Class cntFkeyPanel
        Inherits UserControl

        Private Const C_KEYS As Integer = 12

        ''' <summary>Raised with the key number (1 to 12) when an enabled key is pressed or clicked.</summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        Public mcntFPintF_FUNC(C_KEYS) As Boolean
        Public mcntFPstrL_NAME(C_KEYS) As String
        Public mcntFPstrB_NAME(C_KEYS) As String
        Public mcntFPcolBColor(C_KEYS) As Color
        Public mcntFPcolFColor(C_KEYS) As Color
        Public mcntFPstrMsg As String
        ''' <summary>0 the progress bar's maximum, 1 its value.</summary>
        Public mcntFPintPbar(1) As Integer

        Private ReadOnly mbtnKey(C_KEYS) As Button
        Private ReadOnly mlblMsg As New Label With {.BorderStyle = BorderStyle.Fixed3D, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly mpgbBar As New ProgressBar

        Public Sub New()
            For intI As Integer = 1 To C_KEYS
                mbtnKey(intI) = New Button With {.Tag = intI, .TabStop = False, .Font = New Font(Font.FontFamily, 11)}
                AddHandler mbtnKey(intI).Click, Sub(sender As Object, e As EventArgs) cntFkey_Down_Chk(sender.Tag)
            Next
            Controls.AddRange(mbtnKey.Skip(1).ToArray())
            Controls.Add(mlblMsg)
            Controls.Add(mpgbBar)
            mcntFP_Init()
            cntsubFP_Disp(1)
        End Sub

        Public Sub mcntFP_Init()
            For intI As Integer = 0 To C_KEYS
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>Redraws the keys (1), the message line (5) or the progress bar (6).</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For intI As Integer = 1 To C_KEYS
                        mbtnKey(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                        mbtnKey(intI).BackColor = mcntFPcolBColor(intI)
                        mbtnKey(intI).ForeColor = mcntFPcolFColor(intI)
                        mbtnKey(intI).Enabled = mcntFPintF_FUNC(intI)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpgbBar.Maximum = mcntFPintPbar(0)
                    mpgbBar.Value = Math.Min(mcntFPintPbar(1), mcntFPintPbar(0))
            End Select
            Refresh()
        End Sub

        ''' <summary>Raises cntFkey_Down for key intKey when it is one of F1 to F12 and enabled.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 And intKey <= C_KEYS AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim intW As Integer = Width \ C_KEYS
            mlblMsg.SetBounds(0, 2, Width - 210, 28)
            mpgbBar.SetBounds(Width - 205, 2, 200, 28)
            For intI As Integer = 1 To C_KEYS
                mbtnKey(intI).SetBounds((intI - 1) * intW + 1, 34, intW - 2, Height - 36)
            Next
        End Sub
    End Class
End Namespace
