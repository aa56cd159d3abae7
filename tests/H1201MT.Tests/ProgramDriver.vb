'===============================================================================
'   テスト共通 : プログラムをこのテストのプロセスで起動する
'   起動フォルダ(Application.StartupPath)の INI\初期設定.xml を試験用 DB に向けて置き、
'   ModH1201MT_Main.Main を実行する。画面の開始処理が終わるとテスト手順を動かし、
'   最後に画面を閉じる。手順中に開いたメッセージボックスやダイアログには
'   gqueAnswer に積んだ順に答え、メッセージの文言は glstMessage に残す。
'===============================================================================
Public Module ModProgramDriver

    ''' <summary>
    ''' Cleared at the start of each run. subAnswer appends the text of each message box it answers.
    ''' </summary>
    Public glstMessage As New List(Of String)                  '表示されたメッセージ
    ''' <summary>
    ''' Each modal form takes the next action from this queue. Cleared after each run.
    ''' </summary>
    Public gqueAnswer As New Queue(Of Action(Of Form))         'モーダル画面への答え
    ''' <summary>
    ''' Used only once gqueAnswer is empty. Reset to Nothing after each run.
    ''' </summary>
    Public gactDefault As Action(Of Form)                      '答えが尽きた後の答え

    ''' <summary>
    ''' Set once actTest has been queued on the main form, so the test step runs only once per run.
    ''' </summary>
    Private mblnTestDone As Boolean
    ''' <summary>
    ''' Holds the error reported after the run. Most paths keep the first error, but an exception
    ''' from actTest overwrites it.
    ''' </summary>
    Private mobjError As Exception
    ''' <summary>
    ''' Marks the modal form already being answered, so repeated timer ticks do not answer it twice.
    ''' </summary>
    Private mfrm応答中 As Form                                   '答えを送った画面

    '-------------------------------------------------------------------------------
    '   機能      : 起動フォルダのファイルパス
    '-------------------------------------------------------------------------------
    Public Function fnc起動パス(ByVal strFile As String) As String
        ' Every path lands in the INI folder under Application.StartupPath.
        Return Path.Combine(Application.StartupPath, "INI", strFile)
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 初期設定ファイルを置く（src\INI の設定を試験用 DB と会社に向ける）
    '-------------------------------------------------------------------------------
    Public Sub subプログラム設定(ByVal strFile As String, ByVal intKaisya As Integer)
        ' "." does not match a newline, so each tag is replaced only when its opening and closing
        ' tags sit on the same line.
        Dim encSJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Dim strIni As String = File.ReadAllText(fncRepoPath(Path.Combine("src", "INI", "初期設定.xml")), encSJIS)
        strIni = Text.RegularExpressions.Regex.Replace(strIni, "<Xmlオラクル>.*</Xmlオラクル>", "<Xmlオラクル>" & gstrTestDB & "</Xmlオラクル>")
        strIni = Text.RegularExpressions.Regex.Replace(strIni, "<Xml会社>.*</Xml会社>", "<Xml会社>" & intKaisya & "</Xml会社>")
        File.WriteAllText(strFile, strIni, encSJIS)
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : プログラム実行
    '   機能説明  : intKaisya の会社で起動し、開始処理の後に actTest を画面に対して行う
    '-------------------------------------------------------------------------------
    Public Sub subプログラム実行(ByVal intKaisya As Integer, ByVal actTest As Action(Of H1201MT.mFrmH1201MT))
        ' Polls every 100 ms. The 60-second limit is checked only while no modal form is open.
        Dim tmr As New Timer With {.Interval = 100}
        Dim datLimit As Date = Now.AddSeconds(60)

        ' fnc起動パス("x") is used only to get the INI folder so it can be created.
        Directory.CreateDirectory(Path.GetDirectoryName(fnc起動パス("x")))
        subプログラム設定(fnc起動パス("初期設定.xml"), intKaisya)

        ' Shared state is reset so that results from an earlier run cannot leak into this one.
        glstMessage.Clear()
        mblnTestDone = False
        mobjError = Nothing
        ' Unhandled exceptions on the UI thread come here, which records them and closes all forms
        ' so that Main returns.
        AddHandler Application.ThreadException, AddressOf subThreadException
        ' Mono はタイマーの Tick 中に同じタイマーを動かさないため、答えと手順は
        ' BeginInvoke で後から動かし、Tick はすぐに返す
        AddHandler tmr.Tick,
            Sub()
                Dim frmMain As H1201MT.mFrmH1201MT = Application.OpenForms.OfType(Of H1201MT.mFrmH1201MT).FirstOrDefault()
                ' Picks the most recently opened visible modal form that is not the main form.
                Dim frmModal As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f IsNot frmMain And f.Visible And f.Modal)
                If frmModal IsNot Nothing Then
                    If frmModal IsNot mfrm応答中 Then
                        '同じ画面がもう一度開いた時にも答えるよう、閉じたら印を消す
                        mfrm応答中 = frmModal
                        ' hdl is declared first so the lambda can refer to itself and unsubscribe
                        ' once the form hides.
                        Dim hdl As EventHandler = Nothing
                        hdl = Sub()
                                  RemoveHandler frmModal.VisibleChanged, hdl
                                  mfrm応答中 = Nothing
                              End Sub
                        AddHandler frmModal.VisibleChanged, hdl
                        ' If answering throws, for example because fncボタン finds no matching
                        ' button, the first error is kept and the modal is closed so the program
                        ' is not left waiting on it.
                        frmModal.BeginInvoke(New Action(
                            Sub()
                                Try
                                    subAnswer(frmModal)
                                Catch ex As Exception
                                    mobjError = If(mobjError, ex)
                                    frmModal.Close()
                                End Try
                            End Sub))
                    End If
                ElseIf Now > datLimit Then
                    mobjError = New TimeoutException("画面が終わりません")
                    subAllClose()
                ElseIf Not mblnTestDone AndAlso frmMain IsNot Nothing AndAlso CBool(fnc値(frmMain, "mblnIsInitialized")) Then
                    mblnTestDone = True
                    ' actTest runs on the UI thread. Afterwards the main form is closed unless
                    ' actTest already disposed it, for example through F1.
                    frmMain.BeginInvoke(New Action(
                        Sub()
                            Try
                                actTest(frmMain)
                            Catch ex As Exception
                                mobjError = ex
                            End Try
                            If Not frmMain.IsDisposed Then frmMain.Close()
                        End Sub))
                End If
            End Sub
        tmr.Start()
        Try
            ' Main blocks this thread, and the timer ticks are handled inside its message loop
            ' until it returns.
            H1201MT.ModH1201MT_Main.Main()
        Finally
            tmr.Stop()
            tmr.Dispose()
            RemoveHandler Application.ThreadException, AddressOf subThreadException
        End Try
        ' The answers are cleared even when the run failed, so the next test starts with an empty
        ' queue.
        gqueAnswer.Clear()
        gactDefault = Nothing
        If mobjError IsNot Nothing Then Throw New Exception("プログラム実行中の例外", mobjError)
        ' If this is False, Main returned before the main form ever reported being initialized.
        Assert.True(mblnTestDone, "開始処理が終わりませんでした")
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : モーダル画面へ答える（メッセージボックスは文言を記録）
    '-------------------------------------------------------------------------------
    Private Sub subAnswer(ByVal frm As Form)
        ' Only forms that have a non-public instance field msgbox_text have their text recorded.
        Dim fld = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fld IsNot Nothing Then glstMessage.Add(CStr(fld.GetValue(frm)))
        ' Queued answers come first, then gactDefault. If neither exists, the form is recorded as
        ' unexpected and closed.
        If gqueAnswer.Count > 0 Then
            gqueAnswer.Dequeue()(frm)
        ElseIf gactDefault IsNot Nothing Then
            gactDefault(frm)
        Else
            'テストが予定しない画面は閉じる
            mobjError = If(mobjError, New InvalidOperationException("予定外の画面: " & frm.Text & " " & String.Join("/", glstMessage)))
            frm.Close()
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 答え（ボタン押下）: 画面のうち DialogResult が一致するボタンを押す
    '-------------------------------------------------------------------------------
    Public Function fncボタン(ByVal enmResult As DialogResult) As Action(Of Form)
        Return Sub(frm As Form)
                   'Mono のメッセージボックスは DialogResult でなく文字(Yes/No/OK)で見分ける
                   Dim btn As Button = fnc子コントロール(Of Button)(frm).First(Function(b) b.DialogResult = enmResult OrElse b.Text = enmResult.ToString())
                   btn.PerformClick()
               End Sub
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 画面内の指定型コントロールを全て取得
    '-------------------------------------------------------------------------------
    Public Function fnc子コントロール(Of T As Control)(ByVal ctlParent As Control) As List(Of T)
        ' Depth-first: each control is added before its descendants, so First returns the earliest
        ' control in the tree order.
        Dim lst As New List(Of T)
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is T Then lst.Add(DirectCast(ctl, T))
            lst.AddRange(fnc子コントロール(Of T)(ctl))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Only the first error is kept.
    ''' </summary>
    Private Sub subThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        mobjError = If(mobjError, e.Exception)
        subAllClose()
    End Sub

    Private Sub subAllClose()
        ' The list is copied before closing because closing changes OpenForms. Reverse closes the
        ' most recently opened forms, such as modals, before their owners.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            frm.Close()
        Next
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 画面の非公開メンバーの値 / 非公開メソッドの実行（リフレクション）
    '-------------------------------------------------------------------------------
    Public Function fnc値(ByVal obj As Object, ByVal strName As String) As Object
        ' Looks for a field first and falls back to a property. If neither exists, GetProperty
        ' returns Nothing and the call throws NullReferenceException.
        Const FLAGS As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim fld As Reflection.FieldInfo = obj.GetType().GetField(strName, FLAGS)
        If fld IsNot Nothing Then Return fld.GetValue(obj)
        'WithEvents の項目はプロパティ
        Return obj.GetType().GetProperty(strName, FLAGS).GetValue(obj, Nothing)
    End Function

    Public Function fnc実行(ByVal obj As Object, ByVal strName As String, ParamArray objArgs() As Object) As Object
        ' Looks up the method by name alone, so an overloaded name throws AmbiguousMatchException.
        ' objArgs is passed to Invoke as the argument array.
        Return obj.GetType().GetMethod(strName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(obj, objArgs)
    End Function

End Module
