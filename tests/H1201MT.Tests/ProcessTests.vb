'===============================================================================
'   F12 実行の業務テスト : F12 の後は End でプロセスが終わるため、作ったプログラムを
'   別プロセスで起動し、xdotool でキーを押して表の中身を確かめる（Xvfb の中で動かす）
'===============================================================================
Public Class ProcessTests

    Private Function fncXdotool(ByVal strArgs As String) As String
        ' Runs xdotool with the given arguments and returns everything it wrote to stdout. The
        ' output is read to the end before WaitForExit, so a full pipe cannot stall the child.
        Using prc As Process = Process.Start(New ProcessStartInfo("xdotool", strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            fncXdotool = prc.StandardOutput.ReadToEnd()
            prc.WaitForExit()
        End Using
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 作ったプログラムを strDir へ写して起動し、最初の画面が出るのを待つ
    '               （INI\初期設定.xml は呼ぶ側が置く）
    '-------------------------------------------------------------------------------
    Private Function fncプログラム起動(ByVal strDir As String) As Process
        ' The program runs under mono from strDir, so it looks for its INI folder there.
        Dim psi As New ProcessStartInfo("mono", "H1201MT.exe") With {.WorkingDirectory = strDir, .UseShellExecute = False,
                                                                   .RedirectStandardOutput = True, .RedirectStandardError = True}
        Dim datLimit As Date = Now.AddSeconds(30)

        ' Copies every .dll, plus any file whose path contains "H1201MT.exe", from the test's
        ' startup folder into strDir.
        For Each strFile As String In Directory.GetFiles(Application.StartupPath).Where(Function(f) f.EndsWith(".dll") Or f.Contains("H1201MT.exe"))
            File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        ' MONO_IOMAP=all lets Mono resolve paths regardless of case and backslashes.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        fncプログラム起動 = Process.Start(psi)
        ' Both redirected streams are drained in the background and the results are discarded, so
        ' the program cannot block on a full pipe.
        fncプログラム起動.StandardOutput.ReadToEndAsync()
        fncプログラム起動.StandardError.ReadToEndAsync()
        ' Polls every 500 ms until xdotool finds a window for the process id or 30 seconds pass.
        ' On timeout no error is raised and the process is still returned.
        Do While fncXdotool("search --pid " & fncプログラム起動.Id).Trim() = "" And Now < datLimit
            Threading.Thread.Sleep(500)
        Loop
    End Function

    <Fact>
    Public Sub 開始_設定ファイルがないときとDBに繋がらないときはメッセージの後に終わる()
        ' False runs with no settings file at all. True runs with a settings file whose DB port
        ' has nothing listening.
        For Each blnDB接続 As Boolean In {False, True}
            Dim strDir As String = Path.Combine(Path.GetTempPath(), "H1201MT_" & Guid.NewGuid().ToString("N"))
            Dim strIni As String = Path.Combine(strDir, "INI", "初期設定.xml")
            Dim encSJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

            Directory.CreateDirectory(Path.Combine(strDir, "INI"))
            If blnDB接続 Then                                  '誰も待っていないポートの DB を向ける
                subプログラム設定(strIni, 1)
                ' Every "Port=<digits>" in the Shift_JIS file is rewritten to 5999.
                File.WriteAllText(strIni, Text.RegularExpressions.Regex.Replace(File.ReadAllText(strIni, encSJIS), "Port=\d+", "Port=5999"), encSJIS)
            End If
            Using prc As Process = fncプログラム起動(strDir)
                Threading.Thread.Sleep(3000)
                ' The pointer is moved over the message box so that the Return key reaches it.
                fncXdotool("mousemove 640 512")
                fncXdotool("key Return")                       '強制終了いたします → OK
                ' WaitForExit returns False if the process is still running after 20 seconds, and
                ' the message names which failure case hung.
                Assert.True(prc.WaitForExit(20000), If(blnDB接続, "DB", "設定ファイル") & " の失敗の後にプログラムが終わりません")
            End Using
            Directory.Delete(strDir, True)
        Next
    End Sub

    <Fact>
    Public Sub 実行_変更モードでF12を押すと会社名と締日を更新して終わる()
        Dim cnn As Npgsql.NpgsqlConnection = fncTestDB_Open("systm", "tanto", "zipmf")
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "H1201MT_" & Guid.NewGuid().ToString("N"))

        ' sample.sql is run before start-up so that company 1's row holds known data.
        subExec(cnn, File.ReadAllText(fncRepoPath(Path.Combine("src", "SQL", "sample.sql"))))
        '試験用 DB を向いた初期設定を置いて起動する
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        subプログラム設定(Path.Combine(strDir, "INI", "初期設定.xml"), 1)
        Using prc As Process = fncプログラム起動(strDir)
            Threading.Thread.Sleep(5000)                   '開始処理の終わりを待つ
            fncXdotool("mousemove 640 512")                'キーはポインタの下の画面へ行く
            fncXdotool("type --delay 50 E2E")              '会社名（全選択の上に入力）
            ' The test expects eight Down presses to move from the company-name field to the
            ' closing-day field.
            fncXdotool("key --delay 200 Down Down Down Down Down Down Down Down")
            fncXdotool("type --delay 50 25")               '締日
            fncXdotool("key F12")
            Threading.Thread.Sleep(3000)
            fncXdotool("key Return")                       '実行してもいいですか → はい
            Assert.True(prc.WaitForExit(20000), "F12 の後にプログラムが終わりません")
        End Using

        ' The row is read back only after the process has exited, and sime is compared as the
        ' Integer 25.
        Assert.Equal(New Object() {"E2E", 25}, fnc行(cnn, "select nm, sime from systm where kaisya = 1"))
        cnn.Close()
        Directory.Delete(strDir, True)
    End Sub

End Class
