' Tests of the lookup dialog (frmMASTER_GET.frmMs_Get) and the password dialog
' (frmMASTER_GET.frmPassWord), against the test database (env H1201MT_TEST_DB).
' The dialogs are shown modally for real; the test's own step runs inside the dialog's message loop
' (BeginInvoke from VisibleChanged), and a 10 s guard closes a dialog that was left open.
Imports System.Data
Imports frmMASTER_GET

''' <summary>Connection and the rows these tests own: staff codes 990000-990099, postal codes 1-99.</summary>
Friend Module DialogTestData

    ''' <summary>Puts back this file's rows.</summary>
    Friend Sub subDlgRows(ByVal cnn As Npgsql.NpgsqlConnection)
        ' Rows are cleared first, so leftovers from a failed run cannot cause duplicate inserts.
        subDlgClear(cnn)
        ' Company 1 inserted out of order; company 2 shares one code with company 1.
        For Each r In {New Object() {1, 990003L, "担当Ｃ"}, New Object() {1, 990001L, "担当Ａ"},
                       New Object() {1, 990002L, "担当Ｂ"}, New Object() {2, 990001L, "他社同番"},
                       New Object() {2, 990011L, "他社担当"}}
            ' Level and password are fixed at 1 and 0; only company, code and name vary between
            ' rows.
            subExec(cnn, "insert into tanto (kaisya, cd, nm, level, password) values (@p0, @p1, @p2, 1, 0)", r(0), r(1), r(2))
        Next
        ' Postal codes 1 to 6 all share nm1 "テスト県", and nm2 is "町" plus the code, for example
        ' "町2".
        For i As Integer = 1 To 6
            ' Code 3 has no second half of the name.
            subExec(cnn, "insert into zipmf (cd, nm1, nm2) values (@p0, @p1, @p2)", i, "テスト県", If(i = 3, Nothing, "町" & i))
        Next
    End Sub

    ''' <summary>Removes this file's rows.</summary>
    Friend Sub subDlgClear(ByVal cnn As Npgsql.NpgsqlConnection)
        subExec(cnn, "delete from tanto where cd between @p0 and @p1", 990000L, 990099L)
        subExec(cnn, "delete from zipmf where cd between @p0 and @p1", 1, 99)
    End Sub

    ''' <summary>Shows dlg modally, runs act once it is up, and returns what act threw (or Nothing).</summary>
    Friend Function fncDlgShowAndDo(ByVal dlg As Form, ByVal act As Action) As Exception
        ' Both lambdas capture exThrown, which ends up holding either the exception thrown by act
        ' or the timeout.
        Dim exThrown As Exception = Nothing
        ' Its Tick event runs on the UI thread during the modal loop, so the handler can set
        ' DialogResult directly.
        Dim guard As New Timer With {.Interval = 10000}
        Dim h As EventHandler = Sub(s, e)
                                    ' VisibleChanged fires on both show and hide; the Visible
                                    ' check runs act only on show, and BeginInvoke queues it so it
                                    ' runs once the show is complete, inside ShowDialog's message
                                    ' loop.
                                    If dlg.Visible Then
                                        dlg.BeginInvoke(New MethodInvoker(
                                            Sub()
                                                Try
                                                    act()
                                                Catch ex As Exception
                                                    exThrown = ex
                                                    ' Setting DialogResult on a modal form closes it, so
                                                    ' ShowDialog returns and the exception is reported
                                                    ' instead of the test hanging.
                                                    dlg.DialogResult = DialogResult.Abort
                                                End Try
                                            End Sub))
                                    End If
                                End Sub
        AddHandler guard.Tick, Sub()
                                   guard.Stop()
                                   exThrown = New TimeoutException("dialog left open")
                                   dlg.DialogResult = DialogResult.Abort
                               End Sub
        AddHandler dlg.VisibleChanged, h
        guard.Start()
        Try
            ' This blocks until the form closes, which act itself or the 10 s guard must cause.
            dlg.ShowDialog()
        Finally
            ' The timer is stopped so a late tick cannot abort a later show, and the handler is
            ' removed because one dialog is shown several times within a single test.
            guard.Stop()
            guard.Dispose()
            RemoveHandler dlg.VisibleChanged, h
        End Try
        Return exThrown
    End Function

End Module

''' <summary>The dialog tests run alone: other tests clear these tables, and WinForms on Mono wants
''' one thread at a time.</summary>
<CollectionDefinition("H1201MT Dialogs", DisableParallelization:=True)>
Public Class DialogCollection
End Class

<Collection("H1201MT Dialogs")>
Public Class MsGetListTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before New, so the connection exists before subDlgRows uses it.
    ''' </summary>
    Private ReadOnly mcnn As Npgsql.NpgsqlConnection = fncTestDB_Open()
    Private ReadOnly mdlg As New frmMs_Get With {.mcnnMate = mcnn}

    Public Sub New()
        subDlgRows(mcnn)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mdlg.Dispose()
        subDlgClear(mcnn)
        mcnn.Dispose()
    End Sub

    ''' <summary>Rows of the list as "code:name", limited to this file's staff codes.</summary>
    Private Function fncList(ByVal lngFrom As Long, ByVal lngTo As Long) As String()
        ' The rows are filtered to the given code range, so other rows in the shared tables do not
        ' affect the expected arrays.
        Return mdlg.fncリスト取得().Rows.Cast(Of DataRow)().
            Where(Function(r) CLng(r("cd")) >= lngFrom AndAlso CLng(r("cd")) <= lngTo).
            Select(Function(r) r("cd").ToString() & ":" & r("nm").ToString()).ToArray()
    End Function

    <Fact>
    Public Sub 担当者_その会社の担当者だけをコード順に出す()
        mdlg.mintInMaster = 14
        mdlg.mintInKaisya = 1
        ' The rows were inserted out of order but come back in code order, and company 2's row
        ' with the same code is left out.
        Assert.Equal({"990001:担当Ａ", "990002:担当Ｂ", "990003:担当Ｃ"}, fncList(990000, 990099))
        mdlg.mintInKaisya = 2
        Assert.Equal({"990001:他社同番", "990011:他社担当"}, fncList(990000, 990099))
    End Sub

    <Fact>
    Public Sub 担当者_条件1でコードを絞る()
        mdlg.mintInMaster = 14
        mdlg.mintInKaisya = 1
        mdlg.mblnInCond1_Flag = True
        mdlg.mlngInCond1_From = 990002
        mdlg.mlngInCond1_To = 990003
        ' The filter here lets every code through, so the narrowing to 990002 to 990003 comes from
        ' the dialog, with both ends included.
        Assert.Equal({"990002:担当Ｂ", "990003:担当Ｃ"}, fncList(Long.MinValue, Long.MaxValue))
    End Sub

    <Fact>
    Public Sub 郵便番号_範囲内だけを出し名称は住所1と住所2()
        mdlg.mintInMaster = 24
        mdlg.mblnInCond1_Flag = True
        mdlg.mlngInCond1_From = 2
        mdlg.mlngInCond1_To = 4
        ' Code 3 has a NULL nm2, so its name is nm1 alone, with nothing added for the NULL.
        Assert.Equal({"2:テスト県町2", "3:テスト県", "4:テスト県町4"}, fncList(Long.MinValue, Long.MaxValue))
    End Sub

End Class

<Collection("H1201MT Dialogs")>
Public Class MsGetPickTests
    Implements IDisposable

    Private ReadOnly mcnn As Npgsql.NpgsqlConnection = fncTestDB_Open()
    ''' <summary>
    ''' The dialog is fixed to postal codes 2 to 4, which is three rows.
    ''' </summary>
    Private ReadOnly mdlg As New frmMs_Get With {.mcnnMate = mcnn, .mintInMaster = 24, .mblnInCond1_Flag = True,
                                                 .mlngInCond1_From = 2, .mlngInCond1_To = 4}

    Public Sub New()
        subDlgRows(mcnn)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mdlg.Dispose()
        subDlgClear(mcnn)
        mcnn.Dispose()
    End Sub

    Private Function fncListView() As ListView
        ' Single throws if the form has no ListView or more than one.
        Return mdlg.Controls.OfType(Of ListView)().Single()
    End Function

    <Fact>
    Public Sub 選択_先頭行が選ばれていて選んだ行のコードを返す()
        Dim intSelected As Integer = -1
        Dim blnListActive As Boolean
        Dim ex = fncDlgShowAndDo(mdlg, Sub()
                                        intSelected = fncListView().SelectedIndices(0)
                                        blnListActive = mdlg.ActiveControl Is fncListView()
                                        ' Index 1 in the range 2 to 4 is code 3, which is why
                                        ' mlngOutCD is expected to be 3.
                                        mdlg.sub選択処理(1)
                                    End Sub)
        Assert.Null(ex)
        Assert.Equal(0, intSelected)
        Assert.True(blnListActive)
        ' The virtual list size equals the three rows of the query.
        Assert.Equal(3, fncListView().VirtualListSize)
        Assert.True(mdlg.mblnOutFlag)
        Assert.Equal(3L, mdlg.mlngOutCD)
    End Sub

    <Fact>
    Public Sub 戻る_前に選んでいてもフラグはFalse()
        Dim blnAtShow As Boolean = True
        Assert.Null(fncDlgShowAndDo(mdlg, Sub() mdlg.sub選択処理(0)))
        Assert.True(mdlg.mblnOutFlag)

        Assert.Null(fncDlgShowAndDo(mdlg, Sub()
                                           ' The flag is read at show time to show it has already
                                           ' been reset to False after the previous selection, not
                                           ' only once 戻る runs.
                                           blnAtShow = mdlg.mblnOutFlag
                                           mdlg.sub戻る処理()
                                       End Sub))
        Assert.False(blnAtShow)
        Assert.False(mdlg.mblnOutFlag)

        Assert.Null(fncDlgShowAndDo(mdlg, Sub() mdlg.sub選択処理(0)))
        ' Closing the form directly after an earlier selection must also leave the flag False.
        Assert.Null(fncDlgShowAndDo(mdlg, Sub() mdlg.Close()))
        Assert.False(mdlg.mblnOutFlag)
    End Sub

End Class

<Collection("H1201MT Dialogs")>
Public Class PassWordDialogTests
    Implements IDisposable

    ''' <summary>
    ''' One dialog is reused across several shows, so any value left over from one show to the next
    ''' would surface in the asserts.
    ''' </summary>
    Private ReadOnly mdlg As New frmPassWord

    Public Sub Dispose() Implements IDisposable.Dispose
        mdlg.Dispose()
    End Sub

    ''' <summary>Shows the dialog; at show time records the box and its focus, then types strText and
    ''' presses OK (or cancels when strText is Nothing).</summary>
    Private Function fncShow(ByVal strText As String, ByRef strAtShow As String, ByRef blnFocus As Boolean) As Integer
        Dim box As TextBox = mdlg.Controls.OfType(Of TextBox)().Single()
        Dim strSeen As String = Nothing
        Dim blnSeen As Boolean
        Assert.Null(fncDlgShowAndDo(mdlg, Sub()
                                           strSeen = box.Text
                                           blnSeen = mdlg.ActiveControl Is box
                                           If strText Is Nothing Then
                                               mdlg.sub取消処理()
                                           Else
                                               box.Text = strText
                                               mdlg.subOK処理()
                                           End If
                                       End Sub))
        strAtShow = strSeen
        blnFocus = blnSeen
        ' The value is read after the dialog has closed.
        Return mdlg.mintPassWord
    End Function

    <Fact>
    Public Sub パスワード_毎回空で始まり入力した番号を返す()
        Dim strAtShow As String = Nothing
        Dim blnFocus As Boolean
        Dim box As TextBox = mdlg.Controls.OfType(Of TextBox)().Single()
        Assert.Equal("*"c, box.PasswordChar)

        Assert.Equal(1234, fncShow("1234", strAtShow, blnFocus))
        Assert.Equal("", strAtShow)
        Assert.True(blnFocus)

        ' Cancel gives 0 even right after a show that returned 1234.
        Assert.Equal(0, fncShow(Nothing, strAtShow, blnFocus))       'cancel
        Assert.Equal("", strAtShow)

        Assert.Equal(987, fncShow("987", strAtShow, blnFocus))
        ' OK with empty text gives 0, not the 987 from the previous show.
        Assert.Equal(0, fncShow("", strAtShow, blnFocus))           'empty OK
        Assert.Equal("", strAtShow)
        Assert.True(blnFocus)
    End Sub

End Class
