' Stand-in for the maker's header panel control, which can't be had: the title, the program name,
' the version and three caption/number pairs (store, terminal, staff).
Namespace cntHaedPanel
    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>0 title, 1 program name, 2 version, 3 to 8 caption/number pairs.</summary>
        Public mcntHP_NAME(8) As String

        Public Sub mcntHP_Init()
            mcntHP_NAME = New String(8) {}
            Invalidate()
        End Sub

        Public Sub mcntHP_Disp()
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim intI As Integer
            e.Graphics.Clear(Color.Navy)
            Using fntTitle As New Font(Font.FontFamily, 20, FontStyle.Bold), fnt As New Font(Font.FontFamily, 11)
                e.Graphics.DrawString(mcntHP_NAME(0), fntTitle, Brushes.White, 10, 30)
                e.Graphics.DrawString(mcntHP_NAME(1), fnt, Brushes.White, 10, 5)
                e.Graphics.DrawString(mcntHP_NAME(2), fnt, Brushes.White, 120, 5)
                For intI = 3 To 7 Step 2
                    e.Graphics.DrawString(mcntHP_NAME(intI) & " " & mcntHP_NAME(intI + 1), fnt, Brushes.White, Width - 200, 5 + (intI - 3) * 15)
                Next
            End Using
        End Sub
    End Class
End Namespace
