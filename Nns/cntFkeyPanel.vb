'===============================================================================
'   ファンクションキーパネル cntFkeyPanel.cntFkeyPanel
'   画面下部に F1～F12 のキーを並べる(Shift を押している間は F13～F24 の頁)。
'   キーの押下・クリックを cntFkey_Down で画面へ知らせ、メッセージ行も表示する
'===============================================================================
Namespace cntFkeyPanel

    ''' <summary>
    ''' Holds settings for 24 keys but shows only 12 buttons. The page number decides which half the
    ''' buttons reflect: button position p stands for key p on page 1 and for key p + 12 on page 2.
    ''' Callers fill the public arrays and then call cntsubFP_Disp, because changing an array alone
    ''' changes nothing on screen.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>
        ''' Arrays declared with this bound have 25 slots, 0 to 24. mcntFP_Init resets slot 0 too,
        ''' but no key number maps to it.
        ''' </summary>
        Private Const mintKEY_MAX As Integer = 24       'キーの数(添字 1～24 を使う)
        ''' <summary>
        ''' Also the number of buttons, so key numbers above this value always belong to page 2.
        ''' </summary>
        Private Const mintKEY_PAGE As Integer = 12      '1頁のキーの数

        'キーごとの設定(添字 = キー番号、頁2 は 13～24)
        Public mcntFPintF_FUNC(mintKEY_MAX) As Boolean   'True=押せる
        Public mcntFPstrL_NAME(mintKEY_MAX) As String    'キー名("F1")
        Public mcntFPstrB_NAME(mintKEY_MAX) As String    'キーガイド("終了")
        Public mcntFPcolBColor(mintKEY_MAX) As Color     'キーガイド色
        Public mcntFPcolFColor(mintKEY_MAX) As Color     '文字の色
        Public mcntFPstrMsg As String = ""               'メッセージ行(cntsubFP_Disp(5))

        ''' <summary>
        ''' Raised only for a key whose mcntFPintF_FUNC entry is True, with a key number from 1 to
        ''' 24. The key may come from a button click or from cntFkey_Down_Chk.
        ''' </summary>
        Public Event cntFkey_Down(ByVal intKey As Integer)
        ''' <summary>
        ''' Raised as the mouse enters and leaves a button, with the key number for the page on show
        ''' at that moment.
        ''' </summary>
        Public Event cntFkey_Mouse(ByVal blnEnter As Boolean, ByVal intKey As Integer)

        ''' <summary>
        ''' Slot 0 stays Nothing, and every loop here runs over positions 1 to 12.
        ''' </summary>
        Private mbtnKey(mintKEY_PAGE) As Button          '添字 1～12
        Private mlblMsg As Label
        Private mintPage As Integer = 1                  '表示中の頁(1 or 2)

        Public Sub New()
            Dim inti As Integer

            ' The label is created before the buttons; OnLayout positions nothing until the
            ' twelfth button exists.
            mlblMsg = New Label()
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mlblMsg.Font = New Font(Me.Font.FontFamily, 11.0F, FontStyle.Bold)
            mlblMsg.ForeColor = Color.DarkBlue
            Me.Controls.Add(mlblMsg)

            For inti = 1 To mintKEY_PAGE
                mbtnKey(inti) = New Button()
                ' Tag keeps the position 1 to 12, not the key number. The handlers convert it
                ' through fncKey番号, so the same 12 buttons serve both pages.
                mbtnKey(inti).Tag = inti
                mbtnKey(inti).TabStop = False
                mbtnKey(inti).Font = New Font(Me.Font.FontFamily, 10.0F, FontStyle.Bold)
                AddHandler mbtnKey(inti).Click, AddressOf subKey_Click
                AddHandler mbtnKey(inti).MouseEnter, AddressOf subKey_MouseEnter
                AddHandler mbtnKey(inti).MouseLeave, AddressOf subKey_MouseLeave
                Me.Controls.Add(mbtnKey(inti))
            Next

            ' Sizing after the controls are added lets OnLayout place them at this width.
            Me.Size = New Size(1012, 100)
            ' Every mcntFPintF_FUNC entry starts False, so all buttons begin disabled with no
            ' guide text until the caller sets keys and redisplays.
            Call mcntFP_Init()
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : 初期化
        '   機能説明  : キーの設定とメッセージを全て消し、頁1 を表示する
        '-------------------------------------------------------------------------------
        Public Sub mcntFP_Init()
            Dim inti As Integer

            ' New arrays replace the old ones. A caller holding a reference to an old array would
            ' write to one the panel no longer reads, so reach the arrays through these fields.
            mcntFPintF_FUNC = New Boolean(mintKEY_MAX) {}
            mcntFPstrL_NAME = New String(mintKEY_MAX) {}
            mcntFPstrB_NAME = New String(mintKEY_MAX) {}
            mcntFPcolBColor = New Color(mintKEY_MAX) {}
            mcntFPcolFColor = New Color(mintKEY_MAX) {}
            ' Starts at 0 so slot 0 also holds non-Nothing strings and valid colours.
            For inti = 0 To mintKEY_MAX
                mcntFPstrL_NAME(inti) = ""
                mcntFPstrB_NAME(inti) = ""
                mcntFPcolBColor(inti) = SystemColors.Control
                mcntFPcolFColor(inti) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mlblMsg.Text = ""
            ' Also resets the page to 1. The message label was cleared directly above, so no mode
            ' 5 call is needed.
            Call cntsubFP_Disp(1)
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : 表示
        '   機能説明  : 1=頁1(F1～F12) 2=頁2(F13～F24) 5=メッセージ行に mcntFPstrMsg を表示
        '-------------------------------------------------------------------------------
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim inti As Integer
            Dim intKey As Integer

            Select Case intMode
                Case 1, 2
                    ' Set before the loop so fncKey番号 maps to the new page; for example, mode 2
                    ' shows key 13 on button position 1.
                    mintPage = intMode
                    For inti = 1 To mintKEY_PAGE
                        intKey = fncKey番号(inti)
                        ' The button shows the key name on the first line and the guide on the
                        ' second. A button whose key is not pressable is disabled, so its Click
                        ' never reaches subKey実行.
                        mbtnKey(inti).Text = mcntFPstrL_NAME(intKey) & vbCrLf & mcntFPstrB_NAME(intKey)
                        mbtnKey(inti).BackColor = mcntFPcolBColor(intKey)
                        mbtnKey(inti).ForeColor = mcntFPcolFColor(intKey)
                        mbtnKey(inti).Enabled = mcntFPintF_FUNC(intKey)
                    Next
                ' Mode 5 touches only the message label; any mode other than 1, 2 or 5 does
                ' nothing.
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
            End Select
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : キー n(1～12、頁1)のボタンへフォーカスを移す
        '-------------------------------------------------------------------------------
        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            ' Maps either page's number onto a button position, e.g. 13 gives 1 and 24 gives 12.
            ' VB Mod keeps the dividend's sign, so 0 gives 0 and a negative key gives a value
            ' below 1, both skipped by the test below.
            Dim intPos As Integer = ((intKey - 1) Mod mintKEY_PAGE) + 1

            If intPos >= 1 Then
                mbtnKey(intPos).Focus()
            End If
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : ファンクションキー押下
        '   機能説明  : n(1～12)は表示中の頁のキー(頁2 なら n + 12)、13～24 はそのまま。
        '               押せるキー(mcntFPintF_FUNC)なら cntFkey_Down を起こす
        '-------------------------------------------------------------------------------
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Only 1 to 12 are page-relative: on page 2, key 3 becomes 15. 13 to 24 pass
            ' unchanged, so key 15 still runs while page 1 is on show.
            If intKey >= 1 And intKey <= mintKEY_PAGE Then
                intKey = fncKey番号(intKey)
            End If
            Call subKey実行(intKey)
        End Sub

        Private Sub subKey実行(ByVal intKey As Integer)
            ' Numbers outside 1 to 24, such as 0 or 25, are ignored instead of indexing past the
            ' arrays.
            If intKey >= 1 And intKey <= mintKEY_MAX Then
                If mcntFPintF_FUNC(intKey) Then
                    RaiseEvent cntFkey_Down(intKey)
                End If
            End If
        End Sub

        '表示中の頁で、ボタン位置(1～12)のキー番号
        Private Function fncKey番号(ByVal intPos As Integer) As Integer
            ' Page 1 returns the position itself; page 2 adds 12, e.g. position 5 gives key 17.
            Return intPos + (mintPage - 1) * mintKEY_PAGE
        End Function

        'クリック(フォーカスのあるボタンでの Enter・Space も Click になる)
        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call subKey実行(fncKey番号(CInt(DirectCast(sender, Button).Tag)))
        End Sub

        Private Sub subKey_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(True, fncKey番号(CInt(DirectCast(sender, Button).Tag)))
        End Sub

        Private Sub subKey_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, fncKey番号(CInt(DirectCast(sender, Button).Tag)))
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : 配置
        '   機能説明  : 上にメッセージ行、その下に 4 個ずつ 3 組のキーを幅いっぱいに並べる
        '               （画面の自動拡大縮小の後にも並べ直すよう OnLayout で行う）
        '-------------------------------------------------------------------------------
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            Const intMARGIN As Integer = 8      '左右の余白
            Const intGAP As Integer = 3         'キーの間
            Const intGROUP As Integer = 14      '組の間
            Const intMSG_H As Integer = 26      'メッセージ行の高さ
            Const intKEY_H As Integer = 44      'キーの高さ
            Dim inti As Integer
            Dim intW As Integer
            Dim intX As Integer

            ' Layout can run while the constructor is still adding controls, before the twelfth
            ' button exists, so this check must stay.
            MyBase.OnLayout(e)
            If mbtnKey(mintKEY_PAGE) Is Nothing Then
                Exit Sub
            End If

            mlblMsg.SetBounds(intMARGIN, 2, Me.ClientSize.Width - intMARGIN * 2, intMSG_H)
            ' Eleven gaps separate the 12 keys: 9 inside the groups and 2 between groups. At width
            ' 1012: (1012 − 16 − 27 − 28) \ 12 = 78, and the last key ends at 999.
            intW = (Me.ClientSize.Width - intMARGIN * 2 - intGAP * 9 - intGROUP * 2) \ mintKEY_PAGE
            intX = intMARGIN
            For inti = 1 To mintKEY_PAGE
                mbtnKey(inti).SetBounds(intX, intMSG_H + 4, intW, intKEY_H)
                ' After keys 4 and 8 the wider group gap is added; the gap added after key 12 is
                ' never used.
                intX += intW + If(inti Mod 4 = 0, intGROUP, intGAP)
            Next
        End Sub

    End Class

End Namespace
