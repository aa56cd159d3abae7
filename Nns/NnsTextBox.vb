'===============================================================================
'   入力テキストボックス NnsTextBox.NnsTextBox
'   入力できる文字(数値・日付・時間・郵便番号・許可文字・Shift_JIS バイト数)を制限し、
'   フォーカスが離れる時に値の範囲・日付・時間を調べて書式どおりに表示する
'===============================================================================
Namespace NnsTextBox

    ''' <summary>
    ''' A TextBox that filters each typed character in OnKeyPress through fnc入力可能. When NnsExitCheck
    ''' is set, OnLeave also validates and reformats the whole value through fncExitCheck, and sends
    ''' focus back to the box on failure.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        '入力モード
        Public Enum USE_MODE
            数値入力
            文字入力
            定型入力
            日付入力
            時間入力
            郵便番号
        End Enum

        '文字モード
        Public Enum CHAR_MODE
            文字制限なし
        End Enum

        'どれかのボックスがエラー値を持っている間 True(F11,F12 を止める)
        Public Shared Property NnsErrValueSh As Boolean
        '終了チェックを行った時 True(画面側がクリアする)
        Public Shared Property NnsExitCheckSh As Boolean

        'エラーのボックスへフォーカスを戻している間は、他のボックスの終了チェックを行わない
        Private Shared mblnFocus戻し As Boolean

        ''' <summary>
        ''' NnsMode picks which characters fnc入力可能 allows and which check fncExitCheck runs; modes
        ''' other than numeric, date and time always pass the exit check with the text unchanged.
        ''' </summary>
        Public Property NnsMode As USE_MODE = USE_MODE.文字入力
        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.文字制限なし
        ''' <summary>
        ''' Applied with the VB Format function to the parsed number, so for date and time it
        ''' formats the yyyymmdd or hhmm integer; an empty format leaves the typed text as it is.
        ''' </summary>
        Public Property NnsFormat As String = ""
        ''' <summary>
        ''' Only zero or non-zero matters here: any positive value lets "." be typed in numeric,
        ''' date and time modes, and the number of decimals typed is not limited.
        ''' </summary>
        Public Property NnsDecimal As Integer = 0
        Public Property NnsDefault As String = ""
        ''' <summary>
        ''' Zero means no byte limit.
        ''' </summary>
        Public Property NnsMaxByte As Integer = 0
        ''' <summary>
        ''' Both limits are inclusive and both default to 0, so a numeric box left with these
        ''' defaults accepts only an empty value or a value equal to 0.
        ''' </summary>
        Public Property NnsMinValue As Decimal = 0D
        Public Property NnsMaxValue As Decimal = 0D
        Public Property NnsMsg As String = ""
        Public Property NnsNextFocus As Boolean = False
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean = False
        Public Property Nnsﾏｲﾅｽ As Boolean = False
        ''' <summary>
        ''' NnsErrValue belongs to this box alone, while NnsErrValueSh is shared by every box and
        ''' holds whichever result was written last.
        ''' </summary>
        Public Property NnsErrValue As Boolean = False
        Public Property NnsExitCheck As Boolean = False

        '-------------------------------------------------------------------------------
        '   機能      : 1文字の入力可否
        '   返り値    : True=入力できる
        '   機能説明  : 制御文字は常に可。入力モード・許可文字(NnsOnlyChar)・
        '               選択範囲を置き換えた後の Shift_JIS バイト数(NnsMaxByte)で判断する
        '-------------------------------------------------------------------------------
        Public Function fnc入力可能(ByVal ch As Char) As Boolean
            Dim strAfter As String
            Dim intStart As Integer
            Dim intLength As Integer

            ' Control characters such as Backspace must pass so editing keys still work, and they
            ' are never counted against NnsMaxByte.
            If Char.IsControl(ch) Then
                Return True
            End If

            ' Date and time follow the same rule as numbers, so "/" and ":" cannot be typed and
            ' only appear through NnsFormat or text already in the box.
            Select Case NnsMode
                Case USE_MODE.数値入力, USE_MODE.日付入力, USE_MODE.時間入力
                    ' "-" needs Nnsﾏｲﾅｽ and "." needs NnsDecimal > 0; where they are placed is not
                    ' checked here, so a value like "1-2" is only caught by fncExitCheck.
                    If Not (ch >= "0"c And ch <= "9"c) And _
                       Not (ch = "-"c And Nnsﾏｲﾅｽ) And _
                       Not (ch = "."c And NnsDecimal > 0) Then
                        Return False
                    End If
                Case USE_MODE.郵便番号
                    ' Postal code mode allows digits and "-" in any position, and fncExitCheck
                    ' runs no check for this mode.
                    If Not (ch >= "0"c And ch <= "9"c) And ch <> "-"c Then
                        Return False
                    End If
            End Select

            '許可文字は "0,1,2" のカンマ区切りでも "0123456789-" でもよい
            If NnsOnlyChar <> "" Then
                ' When a list is set, the comma is always refused because it may be a separator,
                ' and any other character must appear somewhere in NnsOnlyChar: with "0,1,2", "1"
                ' passes while "3" and "," fail.
                If ch = ","c Or NnsOnlyChar.IndexOf(ch) < 0 Then
                    Return False
                End If
            End If

            If NnsMaxByte > 0 Then
                ' The clamps keep Remove and Insert in range if the selection reaches past the
                ' text. The result is built as if the key replaced the selection: for text "abcd"
                ' with "bc" selected, typing "x" gives "axd".
                intStart = Math.Min(Me.SelectionStart, Me.Text.Length)
                intLength = Math.Min(Me.SelectionLength, Me.Text.Length - intStart)
                strAfter = Me.Text.Remove(intStart, intLength).Insert(intStart, ch)
                '日付・時間の区切りは数えない(書式付きの表示のまま直せるように)
                If NnsMode = USE_MODE.日付入力 Then
                    strAfter = strAfter.Replace("/", "")
                ElseIf NnsMode = USE_MODE.時間入力 Then
                    strAfter = strAfter.Replace(":", "")
                End If
                ' Shift_JIS counts one byte for ASCII and half-width katakana and two for
                ' full-width characters. With NnsMaxByte 4, "ab" plus "あ" is 4 bytes and passes,
                ' while "abc" plus "あ" is 5 and fails.
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAfter) > NnsMaxByte Then
                    Return False
                End If
            End If

            Return True
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 終了チェック
        '   返り値    : True=正しい値
        '   機能説明  : 空なら NnsDefault を入れる。数値は NnsMinValue～NnsMaxValue、
        '               日付は yyyymmdd('/'無視、0 は日付なし)、時間は hhmm(':'無視)を調べ、
        '               正しければ NnsFormat で表示してエラーフラグを落とし、
        '               誤りならエラーフラグ(NnsErrValue, NnsErrValueSh)を立てる
        '-------------------------------------------------------------------------------
        Public Function fncExitCheck() As Boolean
            ' Starts True so an empty value, and every mode without a check, counts as valid.
            Dim blnOK As Boolean = True
            Dim strValue As String
            Dim decValue As Decimal

            ' The default is used only when the text is exactly empty; a value of spaces is not
            ' replaced, but it is trimmed below and then treated as empty.
            If Me.Text = "" And NnsDefault <> "" Then
                Me.Text = NnsDefault
            End If
            strValue = Trim(Me.Text)

            Select Case NnsMode
                Case USE_MODE.数値入力
                    If strValue <> "" Then
                        ' NumberStyles.Number with the invariant culture accepts "," thousands
                        ' separators, one "." and a leading or trailing sign, so "1,234.5" gives
                        ' 1234.5, which must then lie within NnsMinValue..NnsMaxValue.
                        blnOK = Decimal.TryParse(strValue, Globalization.NumberStyles.Number, _
                                                 Globalization.CultureInfo.InvariantCulture, decValue) _
                                AndAlso decValue >= NnsMinValue AndAlso decValue <= NnsMaxValue
                    End If
                Case USE_MODE.日付入力
                    strValue = strValue.Replace("/", "")
                    If strValue <> "" Then
                        ' fnc数字 runs first so CInt only ever sees at most 8 digits. "0" or
                        ' "00000000" is accepted as no date, while a short value such as "123"
                        ' gives year 0 and fails.
                        blnOK = fnc数字(strValue, 8) AndAlso fnc日付(CInt(strValue))
                        If blnOK Then decValue = CInt(strValue)
                    End If
                Case USE_MODE.時間入力
                    strValue = strValue.Replace(":", "")
                    If strValue <> "" Then
                        ' Up to 4 digits are read as hhmm: "930" is 9:30 and passes, "2400" fails
                        ' on the hour, and "960" fails on the minute.
                        blnOK = fnc数字(strValue, 4) AndAlso _
                                CInt(strValue) \ 100 <= 23 AndAlso CInt(strValue) Mod 100 <= 59
                        If blnOK Then decValue = CInt(strValue)
                    End If
                Case Else
                    ' Clearing strValue here means the text of any other mode is never
                    ' reformatted.
                    strValue = ""
            End Select

            If blnOK Then
                ' An empty value is never formatted, so it stays empty instead of becoming a
                ' formatted zero.
                If strValue <> "" And NnsFormat <> "" Then
                    Me.Text = Format(decValue, NnsFormat)
                End If
                NnsErrValue = False
                ' Every box's check writes the shared flag, so it holds the result of the last
                ' check run.
                NnsErrValueSh = False
            Else
                NnsErrValue = True
                NnsErrValueSh = True
            End If
            Return blnOK
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 数字だけで intMaxLen 桁以内か
        '-------------------------------------------------------------------------------
        Private Function fnc数字(ByVal strValue As String, ByVal intMaxLen As Integer) As Boolean
            ' Enumerable.All is True for an empty string, but both callers only pass non-empty
            ' values.
            Return strValue.Length <= intMaxLen AndAlso strValue.All(Function(c) c >= "0"c And c <= "9"c)
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : yyyymmdd がありうる日付か(0 は日付なしとして可)
        '-------------------------------------------------------------------------------
        Private Function fnc日付(ByVal intYMD As Integer) As Boolean
            ' The number is split by position: 12345678 gives year 1234, month 56 and day 78, and
            ' fails on the month.
            Dim intY As Integer = intYMD \ 10000
            Dim intM As Integer = (intYMD \ 100) Mod 100
            Dim intD As Integer = intYMD Mod 100

            ' The zero test must come before the range checks, which would reject year 0.
            If intYMD = 0 Then
                Return True
            End If
            If intY < 1 Or intM < 1 Or intM > 12 Or intD < 1 Then
                Return False
            End If
            ' DaysInMonth accounts for leap years, so day 29 of month 2 passes only in a leap
            ' year; intY is at most 9999 because fnc数字 limits the value to 8 digits.
            Return intD <= DateTime.DaysInMonth(intY, intM)
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' Marking the key handled drops the character before it reaches the text.
            If Not fnc入力可能(e.KeyChar) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            ' The base call runs first so handlers attached to KeyDown can set Handled and keep
            ' Enter for themselves.
            MyBase.OnKeyDown(e)
            'Enter で次の項目へ(ビープ音を出さない)
            If e.KeyCode = Keys.Enter And e.Modifiers = Keys.None And NnsNextFocus And Not e.Handled Then
                e.Handled = True
                ' SuppressKeyPress stops the KeyPress that would beep, so fnc入力可能 never sees this
                ' Enter.
                e.SuppressKeyPress = True
                If Me.FindForm() IsNot Nothing Then
                    ' Moves forward in tab order, only to tab stops, including nested controls,
                    ' and wraps from the last control back to the first.
                    Me.FindForm().SelectNextControl(Me, True, True, True, True)
                End If
            End If
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then
                Me.SelectAll()
            End If
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : フォーカスが離れる時の終了チェック
        '   機能説明  : 画面の Leave 処理が NnsErrValueSh を見るので、MyBase.OnLeave の前に行う。
        '               誤りならメッセージを出し、フォーカスをこのボックスへ戻す
        '-------------------------------------------------------------------------------
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            ' The shared flag stops a chain of checks: while one box is being given focus back,
            ' the boxes that lose focus on the way skip their own check.
            If NnsExitCheck And Not mblnFocus戻し Then
                ' Set whether the check passes or fails.
                NnsExitCheckSh = True
                If fncExitCheck() = False Then
                    mblnFocus戻し = True
                    MsgBox(If(NnsMsg <> "", NnsMsg, "入力値が正しくありません。"), MsgBoxStyle.OkOnly)
                    ' Focus is returned later through BeginInvoke, so it runs after the current
                    ' focus change has finished.
                    Me.BeginInvoke(New MethodInvoker(AddressOf subFocus戻し))
                End If
            End If
            MyBase.OnLeave(e)
        End Sub

        Private Sub subFocus戻し()
            Try
                Me.Focus()
                '移る途中の項目の Leave 処理が別の場所へフォーカスを移した時は、もう一度戻す
                If Not Me.Focused Then
                    Me.Focus()
                End If
                Me.SelectAll()
            Finally
                ' Finally clears the flag even if Focus throws, so later boxes still run their
                ' checks.
                mblnFocus戻し = False
            End Try
        End Sub

    End Class

End Namespace
