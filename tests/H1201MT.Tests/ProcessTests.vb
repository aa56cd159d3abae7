'===============================================================================
'   F12 実行の業務テスト : F12 の後は End でプロセスが終わるため、作ったプログラムを
'   別プロセスで起動し、xdotool でキーを押して表の中身を確かめる（Xvfb の中で動かす）
'===============================================================================
Public Class ProcessTests

    Private Function fncXdotool(ByVal strArgs As String) As String
        Using prc As Process = Process.Start(New ProcessStartInfo("xdotool", strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            fncXdotool = prc.StandardOutput.ReadToEnd()
            prc.WaitForExit()
        End Using
    End Function

    <Fact>
    Public Sub 実行_変更モードでF12を押すと会社名と締日を更新して終わる()
        Dim cnn As Npgsql.NpgsqlConnection = fncTestDB_Open("systm", "tanto", "zipmf")
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "H1201MT_" & Guid.NewGuid().ToString("N"))
        Dim psi As ProcessStartInfo

        subExec(cnn, File.ReadAllText(fncRepoPath(Path.Combine("src", "SQL", "sample.sql"))))
        '作ったプログラムを別フォルダへ写し、試験用 DB を向いた初期設定を置く
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        For Each strFile As String In Directory.GetFiles(Application.StartupPath).Where(Function(f) f.EndsWith(".dll") Or f.Contains("H1201MT.exe"))
            File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        subプログラム設定(Path.Combine(strDir, "INI", "初期設定.xml"), 1)

        psi = New ProcessStartInfo("mono", "H1201MT.exe") With {.WorkingDirectory = strDir, .UseShellExecute = False,
                                                              .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using prc As Process = Process.Start(psi)
            prc.StandardOutput.ReadToEndAsync()
            prc.StandardError.ReadToEndAsync()
            Dim datLimit As Date = Now.AddSeconds(30)
            Do While fncXdotool("search --pid " & prc.Id).Trim() = "" And Now < datLimit
                Threading.Thread.Sleep(500)
            Loop
            Threading.Thread.Sleep(5000)                   '開始処理の終わりを待つ
            fncXdotool("mousemove 640 512")                'キーはポインタの下の画面へ行く
            fncXdotool("type --delay 50 E2E")              '会社名（全選択の上に入力）
            fncXdotool("key --delay 200 Down Down Down Down Down Down Down Down")
            fncXdotool("type --delay 50 25")               '締日
            fncXdotool("key F12")
            Threading.Thread.Sleep(3000)
            fncXdotool("key Return")                       '実行してもいいですか → はい
            Assert.True(prc.WaitForExit(20000), "F12 の後にプログラムが終わりません")
        End Using

        Assert.Equal(New Object() {"E2E", 25}, fnc行(cnn, "select nm, sime from systm where kaisya = 1"))
        cnn.Close()
        Directory.Delete(strDir, True)
    End Sub

End Class
