<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program from its Sub Main and acts on its forms from inside its message loop, as a
''' user would.
''' </summary>
Public Module Helper
    Private mexcFailure As Exception
    Private ReadOnly mlstTimers As New List(Of Timer)

    ''' <summary>Runs act once a visible open form meets blnMatch; a failure closes all and is rethrown by Run.</summary>
    Public Sub OnForm(ByVal blnMatch As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        Dim tm As New Timer With {.Interval = 300}
        mlstTimers.Add(tm)
        AddHandler tm.Tick, Sub()
                                Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso blnMatch(f))
                                If frm Is Nothing Then Exit Sub
                                tm.Stop()
                                Try
                                    act(frm)
                                Catch ex As Exception
                                    mexcFailure = ex
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse.ToArray
                                        f.Close()
                                    Next
                                End Try
                            End Sub
        tm.Start()
    End Sub

    Public Sub OnForm(Of T As Form)(ByVal act As Action(Of T))
        OnForm(Function(f) TypeOf f Is T, Sub(f) act(f))
    End Sub

    ''' <summary>Starts the program, runs act on the conditions screen, then closes it with F1.</summary>
    Public Sub Run(ByVal act As Action(Of mFrmプリント範囲))
        mexcFailure = Nothing
        OnForm(Of mFrmプリント範囲)(Sub(f)
                                     act(f)
                                     f.CntFP.cntFkey_Down_Chk(1)
                                 End Sub)
        mdlSK5011.Main()
        mlstTimers.ForEach(Sub(tm) tm.Stop())
        mlstTimers.Clear()
        If mexcFailure IsNot Nothing Then Throw New Exception("in the program's loop", mexcFailure)
    End Sub

    ''' <summary>Sets the dates and ticks the stores (the seed's store condition is the selection), then F12.</summary>
    Public Sub Execute(ByVal f As mFrmプリント範囲, ByVal strFrom As String, ByVal strTo As String, ByVal ParamArray intTenpo() As Integer)
        f.txt年月日３From.Text = strFrom
        f.txt年月日３To.Text = strTo
        For intI As Integer = 0 To f.gFrm店舗選択.mintTenpo_Max - 1
            f.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = intTenpo.Contains(f.gFrm店舗選択.mudtTENPO_SET(intI).intCd)
        Next
        f.CntFP.cntFkey_Down_Chk(12)
    End Sub

    ''' <summary>Opens the SK5011 screen for the seed's stores 101 to 103 over 2026/12/01 to 03 and runs act on it.</summary>
    Public Sub OnScreen(ByVal act As Action(Of mFrmSK5011_ｱｲﾃﾑ別店別売上在庫))
        Run(Sub(f)
                OnForm(Of mFrmSK5011_ｱｲﾃﾑ別店別売上在庫)(Sub(s)
                                                       Try
                                                           act(s)
                                                       Finally
                                                           s.Close()
                                                       End Try
                                                   End Sub)
                Execute(f, "2026/12/01", "2026/12/03", 101, 102, 103)
            End Sub)
    End Sub

    ''' <summary>On the SK5011 screen: answers the next save dialog (see AnswerSave) when strAnswer is given, presses key, returns the message line.</summary>
    Public Function PressOnScreen(ByVal key As Keys, Optional ByVal strAnswer As String = Nothing) As String
        Dim strMsg As String = Nothing
        OnScreen(Sub(s)
                     If strAnswer IsNot Nothing Then AnswerSave(strAnswer)
                     PressKey(s, key)
                     strMsg = s.CntFP.mcntFPstrMsg
                 End Sub)
        Return strMsg
    End Function

    ''' <summary>Presses a key on a form as the keyboard does, through its KeyDown.</summary>
    Public Sub PressKey(ByVal f As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Answers the next save dialog: with strFile in the file name box and its Save button, or with
    ''' its Cancel button when strFile is empty.
    ''' </summary>
    Public Sub AnswerSave(ByVal strFile As String)
        OnForm(Function(f) f.AcceptButton IsNot Nothing AndAlso f.GetType.Assembly IsNot GetType(mdlSK5011).Assembly,
               Sub(f)
                   If strFile = "" Then
                       f.CancelButton.PerformClick()
                       Exit Sub
                   End If
                   Controls(f).OfType(Of ComboBox).First(Function(c) c.Text.EndsWith(Path.GetExtension(strFile), StringComparison.OrdinalIgnoreCase)).Text = strFile
                   ''上書き確認
                   OnForm(Function(m) m.GetType.Name = "MessageBoxForm", Sub(m) m.DialogResult = DialogResult.OK)
                   f.AcceptButton.PerformClick()
               End Sub)
    End Sub

    Private Function Controls(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function
End Module
