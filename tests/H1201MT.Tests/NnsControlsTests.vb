'===============================================================================
'   NnsTextBox の入力規則・終了チェックと cntFkeyPanel のキー頁のテスト
'===============================================================================
Public Class NnsControlsTests

    '数値入力のボックス(期首と同じ設定)
    Private Function fnc数値Box(ByVal decMin As Decimal, ByVal decMax As Decimal, ByVal strFormat As String) As NnsTextBox.NnsTextBox
        ' Each call returns a new box, so settings a test adds later, such as NnsDefault or
        ' NnsOnlyChar, stay on that one box.
        Dim txt As New NnsTextBox.NnsTextBox()
        txt.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値入力
        txt.NnsMinValue = decMin
        txt.NnsMaxValue = decMax
        txt.NnsFormat = strFormat
        txt.NnsExitCheck = True
        Return txt
    End Function

    ''' <summary>
    ''' Text is set last, after the mode and format it is checked against.
    ''' </summary>
    Private Function fncBox(ByVal intMode As NnsTextBox.NnsTextBox.USE_MODE, ByVal strFormat As String, ByVal strText As String) As NnsTextBox.NnsTextBox
        Dim txt As New NnsTextBox.NnsTextBox()
        txt.NnsMode = intMode
        txt.NnsFormat = strFormat
        txt.Text = strText
        Return txt
    End Function

    <Fact>
    Public Sub 範囲外はエラーフラグを立て_範囲内は落として書式表示する()
        ' With the range 1 to 12 and format "00", "13" fails the exit check and sets both the
        ' instance flag and the Shared NnsErrValueSh flag. "4" then passes, clears both flags and
        ' is shown padded as "04".
        Dim txt = fnc数値Box(1, 12, "00")
        txt.Text = "13"
        Assert.False(txt.fncExitCheck())
        Assert.True(txt.NnsErrValue)
        Assert.True(NnsTextBox.NnsTextBox.NnsErrValueSh)

        txt.Text = "4"
        Assert.True(txt.fncExitCheck())
        Assert.False(txt.NnsErrValue)
        ' NnsErrValueSh is Shared, so the following valid exit is expected to clear the flag that
        ' the earlier failing exit set.
        Assert.False(NnsTextBox.NnsTextBox.NnsErrValueSh)
        Assert.Equal("04", txt.Text)
    End Sub

    <Fact>
    Public Sub 数値の空欄はそのまま_NnsDefaultがあれば入る_数字以外はエラー()
        Dim txt = fnc数値Box(0, 2, "0")
        txt.Text = ""
        Assert.True(txt.fncExitCheck())
        ' With no NnsDefault, a blank numeric box passes and stays blank.
        Assert.Equal("", txt.Text)

        ' Once NnsDefault is set, the same blank box is filled with that value on exit.
        txt.NnsDefault = "0"
        Assert.True(txt.fncExitCheck())
        Assert.Equal("0", txt.Text)

        ' A minus after the digits is expected to fail even though the range allows 0 to 2.
        txt.Text = "1-"
        Assert.False(txt.fncExitCheck())
    End Sub

    <Fact>
    Public Sub 日付は書式で表示し_ありえない日付はエラー()
        ' Eight digits are shown through the "0000/00/00" format, so "20261215" becomes
        ' "2026/12/15".
        Dim txt = fncBox(NnsTextBox.NnsTextBox.USE_MODE.日付入力, "0000/00/00", "20261215")
        Assert.True(txt.fncExitCheck())
        Assert.Equal("2026/12/15", txt.Text)

        ' The rejected dates are 30 February, month 13, 29 February in the non-leap year 2026, and
        ' day 00.
        For Each strBad In {"20260230", "20261301", "2026/02/29", "20261200"}
            txt.Text = strBad
            Assert.False(txt.fncExitCheck(), strBad)
        Next
        ' A zero date in either form and a blank box pass, as does 29 February in the leap year
        ' 2024.
        For Each strGood In {"0000/00/00", "0", "", "20240229"}
            txt.Text = strGood
            Assert.True(txt.fncExitCheck(), strGood)
        Next
    End Sub

    <Fact>
    Public Sub 時間は書式で表示し_ありえない時間はエラー()
        ' Three digits are padded to four before formatting, so "930" becomes "09:30".
        Dim txt = fncBox(NnsTextBox.NnsTextBox.USE_MODE.時間入力, "00:00", "930")
        Assert.True(txt.fncExitCheck())
        Assert.Equal("09:30", txt.Text)
        Assert.True(txt.fncExitCheck())     '書式付きのままでも通る

        ' The rejected times are hour 24, minute 60, and an already formatted value with minute
        ' 75.
        For Each strBad In {"2400", "1260", "12:75"}
            txt.Text = strBad
            Assert.False(txt.fncExitCheck(), strBad)
        Next
    End Sub

    <Fact>
    Public Sub 数値入力は数字だけ_マイナスと小数点は設定のある時だけ()
        ' With an empty format and no minus or decimal settings, only digits and Backspace are
        ' allowed.
        Dim txt = fnc数値Box(0, 99, "")
        Assert.True(txt.fnc入力可能("7"c))
        Assert.True(txt.fnc入力可能(ChrW(8)))     'Backspace
        Assert.False(txt.fnc入力可能("a"c))
        Assert.False(txt.fnc入力可能("-"c))
        Assert.False(txt.fnc入力可能("."c))

        ' Setting Nnsﾏｲﾅｽ unlocks '-' and setting NnsDecimal to 1 unlocks '.'.
        txt.Nnsﾏｲﾅｽ = True
        txt.NnsDecimal = 1
        Assert.True(txt.fnc入力可能("-"c))
        Assert.True(txt.fnc入力可能("."c))
    End Sub

    <Fact>
    Public Sub 許可文字はカンマ区切りでも文字の並びでもよく_郵便番号は数字とハイフン()
        Dim txt = fnc数値Box(0, 1, "")
        ' The comma only separates the allowed characters, so a comma itself is refused.
        txt.NnsOnlyChar = "0,1"
        Assert.True(txt.fnc入力可能("1"c))
        Assert.False(txt.fnc入力可能("2"c))
        Assert.False(txt.fnc入力可能(","c))

        ' Postal-code mode allows a hyphen without any NnsOnlyChar, and a plain run of characters
        ' also works as NnsOnlyChar.
        Dim txtZip = fncBox(NnsTextBox.NnsTextBox.USE_MODE.郵便番号, "", "")
        Assert.True(txtZip.fnc入力可能("-"c))
        Assert.False(txtZip.fnc入力可能("x"c))
        txtZip.NnsOnlyChar = "0123456789-"
        Assert.True(txtZip.fnc入力可能("5"c))
    End Sub

    <Fact>
    Public Sub 入力はShift_JISのバイト数までで_選択部分は置き換わる()
        ' "ああ" takes 2 + 2 = 4 Shift_JIS bytes, which already equals NnsMaxByte, so adding 'a' at
        ' the end would make 5 and is refused.
        Dim txt = fncBox(NnsTextBox.NnsTextBox.USE_MODE.文字入力, "", "ああ")
        txt.NnsMaxByte = 4
        txt.SelectionStart = txt.Text.Length
        Assert.False(txt.fnc入力可能("a"c))

        txt.Text = "あｱ"                          '半角カナは1バイト
        txt.SelectionStart = txt.Text.Length
        ' "あｱ" takes 2 + 1 = 3 bytes, so 'a' brings the total to exactly 4 and is allowed.
        Assert.True(txt.fnc入力可能("a"c))

        txt.Text = "ああ"                        '1文字目を選んで置き換える
        txt.SelectionStart = 0
        txt.SelectionLength = 1
        ' The selected "あ" (2 bytes) is replaced by "い" (2 bytes), so the total stays at 4.
        Assert.True(txt.fnc入力可能("い"c))
    End Sub

    <Fact>
    Public Sub Fキーは頁1なら番号のまま_頁2なら12足して_押せないキーは知らせない()
        Dim pnl As New cntFkeyPanel.cntFkeyPanel()
        Dim lstKey As New List(Of Integer)
        ' Every key number the panel raises is collected, so the final list shows exactly which
        ' presses got through.
        AddHandler pnl.cntFkey_Down, Sub(intKey) lstKey.Add(intKey)
        pnl.mcntFP_Init()
        ' Only F1 and F13 are enabled. F13 is F1 on page 2.
        pnl.mcntFPintF_FUNC(1) = True
        pnl.mcntFPintF_FUNC(13) = True

        ' On page 1, F1 raises 1 and F2 is disabled. After switching to page 2, F1 raises 1 + 12 =
        ' 13 and F2 maps to 14, which is disabled. The expected list is therefore {1, 13}.
        pnl.cntFkey_Down_Chk(1)
        pnl.cntFkey_Down_Chk(2)
        pnl.cntsubFP_Disp(2)
        pnl.cntFkey_Down_Chk(1)
        pnl.cntFkey_Down_Chk(2)
        Assert.Equal(New Integer() {1, 13}, lstKey.ToArray())
    End Sub

End Class
