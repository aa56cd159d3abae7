' 検索画面 (frmMs_Get) : マスタのコードと名称を一覧し、選んだコードを呼び出し元へ返す。
' Created once by the program and shown again and again with ShowDialog. Master 14 lists the staff
' (table tanto) of a company, master 24 the postal codes (table zipmf).
Namespace frmMASTER_GET

    ''' <summary>
    ''' One instance is reused across showings. Each time it becomes visible it clears the result
    ''' and rebuilds the conditions and the list from the public input fields. Callers therefore set
    ''' those fields before every ShowDialog and read mblnOutFlag and mlngOutCD after it returns.
    ''' </summary>
    Public Class frmMs_Get
        Inherits Form

        '---- 呼び出し元との受け渡し項目
        Public mcnnMate As Npgsql.NpgsqlConnection             '接続（呼び出し元で開いたもの）
        Public mobjCmn As cls共通処理.clsCommDB                 '共通処理（保持のみ）

        Public mintInMaster As Integer                          '検索マスタ 14:担当者 24:郵便番号
        Public mintInKaisya As Integer                          '会社
        ''' <summary>
        ''' Each flag decides both whether its condition row is visible and whether its range is
        ''' added to the query.
        ''' </summary>
        Public mblnInCond1_Flag As Boolean                      '条件１使用フラグ
        Public mstrInCond1_Name As String = ""                  '条件１名称
        ''' <summary>
        ''' sub検索処理 writes the typed range back into these fields. The range from one showing
        ''' therefore reappears at the next unless the caller resets it.
        ''' </summary>
        Public mlngInCond1_From As Long                         '条件１自
        Public mlngInCond1_To As Long                           '条件１至
        Public mblnInCond2_Flag As Boolean                      '条件２使用フラグ
        Public mstrInCond2_Name As String = ""                  '条件２名称
        Public mlngInCond2_From As Long                         '条件２自
        Public mlngInCond2_To As Long                           '条件２至

        Public mblnOutFlag As Boolean                           'True:選択あり False:選択なし
        ''' <summary>
        ''' Set to 0 at each showing; meaningful only when mblnOutFlag is True.
        ''' </summary>
        Public mlngOutCD As Long                                '選択したコード

        '---- 画面部品
        Private ReadOnly pnl条件 As New Panel
        Private ReadOnly lbl条件1 As New Label
        Private ReadOnly txt条件1_From As New TextBox
        Private ReadOnly lbl条件1_間 As New Label
        Private ReadOnly txt条件1_To As New TextBox
        Private ReadOnly lbl条件2 As New Label
        Private ReadOnly txt条件2_From As New TextBox
        Private ReadOnly lbl条件2_間 As New Label
        Private ReadOnly txt条件2_To As New TextBox
        Private ReadOnly btn検索 As New Button
        Private ReadOnly lvwリスト As New ListView
        Private ReadOnly pnlボタン As New Panel
        Private ReadOnly btn選択 As New Button
        Private ReadOnly btn戻る As New Button

        ' The rows of the list on show; the ListView is virtual and draws its lines from here, so
        ' even the whole postal table (over 100,000 rows) appears at once.
        Private mdtリスト As DataTable

        Private Const cint条件行 As Integer = 25                 '条件１行の高さ

        Public Sub New()
            '-------------------------------------------------------------------------------
            '   機能      : 画面部品の作成
            '   返り値    : なし
            '   機能説明  : コードだけで画面を組み立てる（.resx なし）
            '-------------------------------------------------------------------------------
            Me.Text = "検索"
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(440, 440)
            Me.MinimumSize = New Size(360, 250)

            '---- 条件（自・至）
            subCondRow(lbl条件1, txt条件1_From, lbl条件1_間, txt条件1_To, 4, 0)
            ' Row 1 takes tab indexes 0 to 3 and row 2 takes 4 to 7, so btn検索 at 8 follows both.
            ' Row 2 sits one row height lower, at top 29.
            subCondRow(lbl条件2, txt条件2_From, lbl条件2_間, txt条件2_To, 4 + cint条件行, 4)
            btn検索.Text = "検索"
            btn検索.Location = New Point(325, 1)
            btn検索.Size = New Size(75, 26)                    'CJK の行高でも文字が収まる高さ
            btn検索.TabIndex = 8
            ' Starts at one row's height; frmMs_Get_VisibleChanged resizes it to match the flags.
            pnl条件.Size = New Size(440, cint条件行 + 4)
            pnl条件.Dock = DockStyle.Top
            pnl条件.TabIndex = 0
            pnl条件.Controls.AddRange(New Control() {lbl条件1, txt条件1_From, lbl条件1_間, txt条件1_To,
                                                    lbl条件2, txt条件2_From, lbl条件2_間, txt条件2_To, btn検索})

            '---- 一覧（仮想モード）
            lvwリスト.View = View.Details
            lvwリスト.FullRowSelect = True
            lvwリスト.MultiSelect = False
            lvwリスト.HideSelection = False
            lvwリスト.GridLines = True
            ' The ListView holds no items of its own. VirtualListSize gives the row count, and
            ' RetrieveVirtualItem builds each line on demand from mdtリスト.
            lvwリスト.VirtualMode = True
            lvwリスト.Dock = DockStyle.Fill
            lvwリスト.TabIndex = 1
            lvwリスト.Columns.Add("コード", 90)
            lvwリスト.Columns.Add("名称", 320)

            '---- ボタン
            btn選択.Text = "選択"
            btn選択.Size = New Size(80, 26)
            ' Places the buttons at 264 and 352, 8 pixels apart, with 8 pixels to the right edge
            ' of the 440-pixel width.
            btn選択.Location = New Point(440 - 2 * 88, 7)
            btn選択.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btn選択.TabIndex = 0
            btn戻る.Text = "戻る"
            btn戻る.Size = New Size(80, 26)
            btn戻る.Location = New Point(440 - 88, 7)
            btn戻る.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btn戻る.TabIndex = 1
            ' Sized before docking, so the right-anchored buttons keep their place as it widens.
            pnlボタン.Size = New Size(440, 40)
            pnlボタン.Dock = DockStyle.Bottom
            pnlボタン.TabIndex = 2
            pnlボタン.Controls.AddRange(New Control() {btn選択, btn戻る})

            ' Fill is added first so it docks last, between the condition rows and the buttons.
            Me.Controls.Add(lvwリスト)
            Me.Controls.Add(pnl条件)
            Me.Controls.Add(pnlボタン)
            ' The caller only sets 500 (one condition row) or 525 (two); without rows it is 475.
            Me.Height = 475

            ' Runs on every showing; Load would fire only once for a form that is reused.
            AddHandler Me.VisibleChanged, AddressOf frmMs_Get_VisibleChanged
            ' With KeyPreview on, the form sees Enter and Escape before the focused control.
            AddHandler Me.KeyDown, AddressOf frmMs_Get_KeyDown
            AddHandler lvwリスト.RetrieveVirtualItem, AddressOf lvwリスト_RetrieveVirtualItem
            AddHandler lvwリスト.DoubleClick, AddressOf lvwリスト_DoubleClick
            AddHandler btn検索.Click, AddressOf btn検索_Click
            AddHandler btn選択.Click, AddressOf btn選択_Click
            AddHandler btn戻る.Click, AddressOf btn戻る_Click
            For Each txt As TextBox In New TextBox() {txt条件1_From, txt条件1_To, txt条件2_From, txt条件2_To}
                AddHandler txt.KeyPress, AddressOf sub数字だけ_KeyPress
            Next
        End Sub

        Private Sub subCondRow(ByVal lbl As Label, ByVal txtFrom As TextBox, ByVal lbl間 As Label,
                               ByVal txtTo As TextBox, ByVal intTop As Integer, ByVal intTab As Integer)
            '-------------------------------------------------------------------------------
            '   機能      : 条件１行（名称・自・～・至）の配置
            '   返り値    : なし
            '   機能説明  :
            '-------------------------------------------------------------------------------
            lbl.AutoSize = False
            lbl.Location = New Point(8, intTop + 3)
            lbl.Size = New Size(95, 18)
            lbl.TabIndex = intTab
            txtFrom.Location = New Point(105, intTop)
            txtFrom.Size = New Size(90, 21)
            txtFrom.MaxLength = 10
            txtFrom.TextAlign = HorizontalAlignment.Right
            txtFrom.TabIndex = intTab + 1
            lbl間.Text = "～"
            lbl間.AutoSize = False
            lbl間.Location = New Point(198, intTop + 3)
            lbl間.Size = New Size(22, 18)
            lbl間.TabIndex = intTab + 2
            txtTo.Location = New Point(222, intTop)
            txtTo.Size = New Size(90, 21)
            txtTo.MaxLength = 10
            txtTo.TextAlign = HorizontalAlignment.Right
            txtTo.TabIndex = intTab + 3
        End Sub

        ''' <summary>
        ''' Shadows is not virtual, so this runs only when called through a frmMs_Get reference. A
        ''' call made through a Form reference runs the base ShowDialog and skips the refocus.
        ''' </summary>
        Public Shadows Function ShowDialog() As DialogResult
            '-------------------------------------------------------------------------------
            '   機能      : 検索画面の表示
            '   返り値    : DialogResult
            '   機能説明  : 閉じた時に呼び出し元の入力項目へフォーカスを戻してから返る
            '               （Mono は戻すのが後になるため、呼び出し元の次項目移動が効かない）
            '-------------------------------------------------------------------------------
            Dim frm呼出元 As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f IsNot Me And f.Visible)
            ' Read before showing: the last visible open form other than this one is taken as the
            ' caller. With none, nothing is refocused afterwards.
            Dim con項目 As Control = If(frm呼出元 Is Nothing, Nothing, frm呼出元.ActiveControl)

            ' Blocks until sub選択処理 or sub戻る処理 sets DialogResult; that value is returned.
            ShowDialog = MyBase.ShowDialog()
            If con項目 IsNot Nothing Then
                con項目.Focus()
            End If
        End Function

        Private Sub frmMs_Get_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
            '-------------------------------------------------------------------------------
            '   機能      : 表示のたびの初期処理
            '   返り値    : なし
            '   機能説明  : 選択結果を消し、条件と一覧を呼び出し元の指定で作り直す
            '-------------------------------------------------------------------------------
            If Me.Visible = False Then
                Exit Sub
            End If

            mblnOutFlag = False
            mlngOutCD = 0

            Select Case mintInMaster
                Case 14
                    Me.Text = "担当者検索"
                    lvwリスト.Columns(0).Text = "コード"
                    lvwリスト.Columns(1).Text = "担当者名"
                Case 24
                    Me.Text = "郵便番号検索"
                    lvwリスト.Columns(0).Text = "郵便番号"
                    lvwリスト.Columns(1).Text = "住所"
                Case Else
                    Me.Text = "検索"
                    lvwリスト.Columns(0).Text = "コード"
                    lvwリスト.Columns(1).Text = "名称"
            End Select

            '---- 条件行は使用フラグの立つものだけ見せる
            lbl条件1.Text = If(mstrInCond1_Name = "", "コード", mstrInCond1_Name)
            lbl条件2.Text = If(mstrInCond2_Name = "", "コード２", mstrInCond2_Name)
            ' Writes back whatever the fields hold, so a Long.MaxValue left by an earlier search
            ' shows as all 19 digits.
            txt条件1_From.Text = Format(mlngInCond1_From, "0")
            txt条件1_To.Text = Format(mlngInCond1_To, "0")
            txt条件2_From.Text = Format(mlngInCond2_From, "0")
            txt条件2_To.Text = Format(mlngInCond2_To, "0")
            For Each con As Control In New Control() {lbl条件1, txt条件1_From, lbl条件1_間, txt条件1_To}
                con.Visible = mblnInCond1_Flag
            Next
            For Each con As Control In New Control() {lbl条件2, txt条件2_From, lbl条件2_間, txt条件2_To}
                con.Visible = mblnInCond2_Flag
            Next
            ' Set from the flags: Visible of a child reads False while its panel is hidden.
            btn検索.Visible = mblnInCond1_Flag Or mblnInCond2_Flag
            pnl条件.Visible = mblnInCond1_Flag Or mblnInCond2_Flag
            ' Flag 1 alone gives 29; flag 2 gives 54 even when flag 1 is off, leaving row 1 as
            ' blank space.
            pnl条件.Height = If(mblnInCond2_Flag, 2 * cint条件行, cint条件行) + 4

            Call subリスト表示()
            ' The list holds the focus with its first row chosen, so Enter picks at once.
            Me.ActiveControl = lvwリスト
        End Sub

        Public Function fncリスト取得() As DataTable
            '-------------------------------------------------------------------------------
            '   機能      : 検索マスタ・条件による一覧の取得
            '   返り値    : 列 cd (Long) と nm (String) の表（コード順）
            '   機能説明  : 14:担当者（会社 mintInKaisya） 24:郵便番号（名称は nm1 & nm2）
            '               条件１・２は使用フラグが立つ時、コードの自～至で絞る
            '-------------------------------------------------------------------------------
            Dim dtリスト As New DataTable
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            dtリスト.Columns.Add("cd", GetType(Long))
            dtリスト.Columns.Add("nm", GetType(String))

            ' An unknown master returns the empty two-column table without querying, so the list
            ' simply shows no rows.
            Select Case mintInMaster
                Case 14
                    strSQL = "select cd, nm from tanto"
                    lstWhere.Add("kaisya = @kaisya")
                Case 24
                    strSQL = "select cd, nm1, nm2 from zipmf"
                Case Else
                    Return dtリスト
            End Select
            ' For master 14 with condition 1 on, the query becomes "select cd, nm from tanto where
            ' kaisya = @kaisya and cd between @from1 and @to1 order by cd".
            If mblnInCond1_Flag = True Then
                lstWhere.Add("cd between @from1 and @to1")
            End If
            If mblnInCond2_Flag = True Then
                lstWhere.Add("cd between @from2 and @to2")
            End If
            ' Master 24 with no conditions gets no where clause and reads the whole table.
            If lstWhere.Count > 0 Then
                strSQL &= " where " & String.Join(" and ", lstWhere)
            End If
            strSQL &= " order by cd"

            ' Parameters are added only for names present in the query text. mcnnMate must already
            ' be open.
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
                If mintInMaster = 14 Then
                    cmd.Parameters.AddWithValue("kaisya", mintInKaisya)
                End If
                If mblnInCond1_Flag = True Then
                    cmd.Parameters.AddWithValue("from1", mlngInCond1_From)
                    cmd.Parameters.AddWithValue("to1", mlngInCond1_To)
                End If
                If mblnInCond2_Flag = True Then
                    cmd.Parameters.AddWithValue("from2", mlngInCond2_From)
                    cmd.Parameters.AddWithValue("to2", mlngInCond2_To)
                End If
                Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        If mintInMaster = 14 Then
                            ' Convert.ToInt64 turns any integer cd column type into the Long
                            ' column; a DBNull name becomes an empty string through ToString.
                            dtリスト.Rows.Add(Convert.ToInt64(rdr("cd")), rdr("nm").ToString())
                        Else
                            ' The two address parts are joined with no separator.
                            dtリスト.Rows.Add(Convert.ToInt64(rdr("cd")),
                                              rdr("nm1").ToString() & rdr("nm2").ToString())
                        End If
                    End While
                End Using
            End Using

            Return dtリスト
        End Function

        Private Sub subリスト表示()
            '-------------------------------------------------------------------------------
            '   機能      : 一覧の表示
            '   返り値    : なし
            '   機能説明  : fncリスト取得の結果を一覧に載せ、先頭行を選択する
            '-------------------------------------------------------------------------------
            Dim dtリスト As DataTable

            ' A query failure shows the message and continues with an empty table of the same
            ' columns, so the list code below runs the same way.
            Try
                dtリスト = fncリスト取得()
            Catch ex As Exception
                MsgBox("検索できませんでした。" & vbCrLf & ex.Message)
                dtリスト = New DataTable
                dtリスト.Columns.Add("cd", GetType(Long))
                dtリスト.Columns.Add("nm", GetType(String))
            End Try

            ' Clearing the selection and zeroing the size before swapping tables stops the
            ' ListView from asking the new table for an index sized by the old one.
            lvwリスト.SelectedIndices.Clear()
            lvwリスト.VirtualListSize = 0
            mdtリスト = dtリスト
            lvwリスト.VirtualListSize = mdtリスト.Rows.Count
            If mdtリスト.Rows.Count > 0 Then
                ' The first row is selected and focused so Enter or 選択 works without a click. With
                ' no rows nothing is selected, and selection does nothing.
                lvwリスト.SelectedIndices.Add(0)
                lvwリスト.FocusedItem = lvwリスト.Items(0)
                lvwリスト.EnsureVisible(0)
            End If
            ' Redraws lines the ListView may still hold from the previous table.
            lvwリスト.Invalidate()
        End Sub

        Private Sub lvwリスト_RetrieveVirtualItem(ByVal sender As Object, ByVal e As RetrieveVirtualItemEventArgs)
            ' e.ItemIndex stays below VirtualListSize, which is set to this table's row count.
            Dim row As DataRow = mdtリスト.Rows(e.ItemIndex)
            Dim strCD As String

            If mintInMaster = 24 Then
                ' Postal codes get a hyphen and leading zeros, e.g. 1234567 gives "123-4567" and
                ' 600001 gives "060-0001".
                strCD = Format(row("cd"), "000-0000")
            Else
                strCD = Format(row("cd"), "0")
            End If
            e.Item = New ListViewItem(New String() {strCD, CStr(row("nm"))})
        End Sub

        Private Sub sub検索処理()
            '-------------------------------------------------------------------------------
            '   機能      : 条件（自・至）で一覧を作り直す
            '   返り値    : なし
            '   機能説明  : 空の自は 0、空の至は上限なし
            '-------------------------------------------------------------------------------
            If mblnInCond1_Flag = True Then
                mlngInCond1_From = fnc数値(txt条件1_From.Text, 0)
                mlngInCond1_To = fnc数値(txt条件1_To.Text, Long.MaxValue)
            End If
            If mblnInCond2_Flag = True Then
                mlngInCond2_From = fnc数値(txt条件2_From.Text, 0)
                mlngInCond2_To = fnc数値(txt条件2_To.Text, Long.MaxValue)
            End If
            Call subリスト表示()
            ' Focus returns to the list so the next Enter picks a row rather than searching again.
            lvwリスト.Focus()
        End Sub

        Private Function fnc数値(ByVal strText As String, ByVal lngEmpty As Long) As Long
            Dim lngValue As Long

            ' TryParse fails on empty text, on non-digits and on values beyond Long; each of these
            ' returns the supplied default.
            If Long.TryParse(Trim(strText), lngValue) = False Then
                Return lngEmpty
            End If
            Return lngValue
        End Function

        Public Sub sub選択処理(ByVal intRow As Integer)
            '-------------------------------------------------------------------------------
            '   機能      : 一覧の行を選んで閉じる
            '   返り値    : なし
            '   機能説明  : 行のコードを mlngOutCD に、mblnOutFlag = True（行がなければ何もしない）
            '-------------------------------------------------------------------------------
            If mdtリスト Is Nothing OrElse intRow < 0 OrElse intRow >= mdtリスト.Rows.Count Then
                Exit Sub
            End If
            mlngOutCD = CLng(mdtリスト.Rows(intRow)("cd"))
            mblnOutFlag = True
            ' Setting DialogResult on a modal form closes it, and the value becomes the ShowDialog
            ' result.
            Me.DialogResult = DialogResult.OK
        End Sub

        Public Sub sub戻る処理()
            '-------------------------------------------------------------------------------
            '   機能      : 選ばずに閉じる
            '   返り値    : なし
            '   機能説明  : mblnOutFlag = False
            '-------------------------------------------------------------------------------
            mblnOutFlag = False
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Function fnc選択行() As Integer
            ' MultiSelect is off, so there is at most one selected index.
            If lvwリスト.SelectedIndices.Count = 0 Then
                Return -1
            End If
            Return lvwリスト.SelectedIndices(0)
        End Function

        Private Sub frmMs_Get_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                ' Escape closes without a choice whichever control has focus.
                Case Keys.Escape
                    e.Handled = True
                    Call sub戻る処理()
                Case Keys.Enter
                    ' Buttons answer Enter by their own click.
                    If Me.ActiveControl Is lvwリスト Then
                        e.Handled = True
                        ' SuppressKeyPress keeps the Enter from reaching the focused control as a
                        ' keystroke.
                        e.SuppressKeyPress = True
                        Call sub選択処理(fnc選択行())
                    ElseIf TypeOf Me.ActiveControl Is TextBox Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        Call sub検索処理()
                    End If
            End Select
        End Sub

        Friend Shared Sub sub数字だけ_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            ' Half-width digits only (and control keys such as Backspace); the password box uses it too.
            If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If
        End Sub

        Private Sub lvwリスト_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            ' Picks whichever row is selected; with none selected, sub選択処理 does nothing.
            Call sub選択処理(fnc選択行())
        End Sub

        Private Sub btn検索_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call sub検索処理()
        End Sub

        Private Sub btn選択_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call sub選択処理(fnc選択行())
        End Sub

        Private Sub btn戻る_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call sub戻る処理()
        End Sub

    End Class

End Namespace
