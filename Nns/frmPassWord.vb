' パスワード入力画面 (frmPassWord) : 数字のパスワードを入力させ、mintPassWord に返す。
' Created once by the program and shown again and again with ShowDialog; every showing starts empty.
Namespace frmMASTER_GET

    ''' <summary>
    ''' Shown modally with ShowDialog; the caller reads mintPassWord only after ShowDialog returns,
    ''' because setting DialogResult in subOK処理 or sub取消処理 hides the form but keeps the instance and
    ''' its field.
    ''' </summary>
    Public Class frmPassWord
        Inherits Form

        ''' <summary>
        ''' A typed 0, an empty box and a cancel all leave 0 here, so a caller cannot tell them
        ''' apart by this value alone.
        ''' </summary>
        Public mintPassWord As Integer                          '入力したパスワード（空・取消は 0）

        Private ReadOnly lblパスワード As New Label
        Private ReadOnly txtパスワード As New TextBox
        Private ReadOnly btnOK As New Button
        Private ReadOnly btn取消 As New Button

        Public Sub New()
            '-------------------------------------------------------------------------------
            '   機能      : 画面部品の作成
            '   返り値    : なし
            '   機能説明  : コードだけで画面を組み立てる（.resx なし）
            '-------------------------------------------------------------------------------
            Me.Text = "パスワード入力"
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            ' KeyPreview lets the form's KeyDown see Escape and Enter before the focused text box
            ' or button handles them.
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(300, 100)

            lblパスワード.Text = "パスワード"
            lblパスワード.AutoSize = False
            lblパスワード.Location = New Point(15, 22)
            lblパスワード.Size = New Size(85, 18)
            lblパスワード.TabIndex = 0

            txtパスワード.Location = New Point(105, 19)
            txtパスワード.Size = New Size(175, 21)
            txtパスワード.PasswordChar = "*"c
            ' Nine digits top out at 999999999, below Integer.MaxValue 2147483647, so the TryParse
            ' in subOK処理 cannot overflow on typed digits.
            txtパスワード.MaxLength = 9                          'Integer に収まる桁数
            txtパスワード.TabIndex = 1

            btnOK.Text = "OK"
            btnOK.Location = New Point(115, 62)
            btnOK.Size = New Size(80, 26)
            btnOK.TabIndex = 2

            btn取消.Text = "キャンセル"
            btn取消.Location = New Point(200, 62)
            btn取消.Size = New Size(80, 26)
            btn取消.TabIndex = 3

            Me.Controls.AddRange(New Control() {lblパスワード, txtパスワード, btnOK, btn取消})

            AddHandler Me.VisibleChanged, AddressOf frmPassWord_VisibleChanged
            AddHandler Me.KeyDown, AddressOf frmPassWord_KeyDown
            AddHandler txtパスワード.KeyPress, AddressOf frmMs_Get.sub数字だけ_KeyPress
            AddHandler btnOK.Click, AddressOf btnOK_Click
            AddHandler btn取消.Click, AddressOf btn取消_Click
        End Sub

        Private Sub frmPassWord_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
            '-------------------------------------------------------------------------------
            '   機能      : 表示のたびの初期処理
            '   返り値    : なし
            '   機能説明  : 入力を空にし、入力欄にフォーカスを置く
            '-------------------------------------------------------------------------------
            If Me.Visible = False Then
                Exit Sub
            End If
            mintPassWord = 0
            txtパスワード.Text = ""
            ' Setting ActiveControl puts the caret in the box, so the first keystroke of each
            ' showing goes into the password.
            Me.ActiveControl = txtパスワード
        End Sub

        Public Sub subOK処理()
            '-------------------------------------------------------------------------------
            '   機能      : 入力を確定して閉じる
            '   返り値    : なし
            '   機能説明  : 入力した数字を mintPassWord に（空・数字でない時は 0）
            '-------------------------------------------------------------------------------
            Dim intValue As Integer

            ' Trim drops surrounding spaces, so " 0123 " gives 123; empty or non-numeric text
            ' fails TryParse and becomes 0.
            If Integer.TryParse(Trim(txtパスワード.Text), intValue) = False Then
                intValue = 0
            End If
            mintPassWord = intValue
            ' On a modal form, setting DialogResult closes it and makes ShowDialog return that
            ' value.
            Me.DialogResult = DialogResult.OK
        End Sub

        Public Sub sub取消処理()
            '-------------------------------------------------------------------------------
            '   機能      : 入力を取り消して閉じる
            '   返り値    : なし
            '   機能説明  : mintPassWord = 0
            '-------------------------------------------------------------------------------
            mintPassWord = 0
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Sub frmPassWord_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True
                    Call sub取消処理()
                Case Keys.Enter
                    ' Buttons answer Enter by their own click.
                    If Me.ActiveControl Is txtパスワード Then
                        e.Handled = True
                        e.SuppressKeyPress = True
                        Call subOK処理()
                    End If
            End Select
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call subOK処理()
        End Sub

        Private Sub btn取消_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call sub取消処理()
        End Sub

    End Class

End Namespace
