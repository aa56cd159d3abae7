'===============================================================================
'   FrmH1201MT_設定 のテスト
'   画面定義ファイルの往復（読む → 2 項目変える → 書く → 読み直す）と、
'   ダイアログのキャンセル（ファイルは変わらない）／ＯＫ（書き戻す）
'===============================================================================
Public Class SettingsDialogTests

    Private Const mstr会社番号 As String = "                会社番号 :,0009,000,0120,0010,0140,0220,0000,0001,0001,0000,000000,会社コードを設定してください　１－９９９                                 ,     ,"
    Private Const mstr会社名 As String = "                    会社名 :,0009,002,0150,0010,0140,0000,0000,0002,0001,0000,      ,会社名を設定してください。                                               ,     ,"
    Private Const mstr価格設定1 As String = "              価格設定1 :,0000,020,0210,0538,0706,0000,0000,0020,0001,0000,000000,価格設定1を設定してください　　１－９９９９９９９                        ,     ,"

    '一時フォルダに INI\H1201MT_システムマスタメンテ.xml を作り、そのパスを返す
    Private Function fnc見本作成(ByVal strDir As String) As String
        Dim objXml As New XmlData
        Dim strFile As String = Path.Combine(strDir, "INI", "H1201MT_システムマスタメンテ.xml")

        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        objXml.Xml会社番号 = mstr会社番号
        objXml.Xml会社名 = mstr会社名
        objXml.Xml価格設定1 = mstr価格設定1
        FrmH1201MT_設定.sub画面定義_Write(strFile, objXml)
        Return strFile
    End Function

    Private Function fnc一時フォルダ() As String
        ' The GUID in "N" format is 32 hex digits with no hyphens, so each test gets its own
        ' folder and parallel or repeated runs never share a definition file.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "H1201MT_設定_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    <Fact>
    Public Sub 往復_変更した2項目だけが変わる()
        Dim strDir As String = fnc一時フォルダ()
        Try
            Dim strFile As String = fnc見本作成(strDir)
            Dim objXml As XmlData = FrmH1201MT_設定.fnc画面定義_Read(strFile)

            ' 40 項目が画面の順に並ぶ
            Dim objField = FrmH1201MT_設定.fnc項目一覧()
            Assert.Equal(40, objField.Length)
            Assert.Equal("Xml会社番号", objField(0).Name)
            Assert.Equal("Xml価格設定1", objField(19).Name)
            Assert.Equal("Xml法人番号", objField(39).Name)

            ' 読んだまま書けばファイルはバイト単位で同じ
            Dim bytBefore As Byte() = File.ReadAllBytes(strFile)
            FrmH1201MT_設定.sub画面定義_Write(strFile, objXml)
            ' Byte-for-byte equality shows that Write is deterministic and that Read keeps each
            ' record string exactly as stored, padding included.
            Assert.Equal(bytBefore, File.ReadAllBytes(strFile))
            Assert.Equal(mstr会社名, objXml.Xml会社名)

            ' 価格設定1 のレベル 0000 → 0009、会社名 の新規値を変える（一覧と同じ 14 列で渡す）
            Dim str価格() As String = FrmH1201MT_設定.fnc項目分割(objXml.Xml価格設定1).Take(14).ToArray()
            str価格(1) = "0009"
            objXml.Xml価格設定1 = FrmH1201MT_設定.fnc項目結合(objXml.Xml価格設定1, str価格)
            Dim str会社名() As String = FrmH1201MT_設定.fnc項目分割(objXml.Xml会社名).Take(14).ToArray()
            ' Index 11 is the blank six-space value in the 会社名 record.
            str会社名(11) = "ABC商事"
            objXml.Xml会社名 = FrmH1201MT_設定.fnc項目結合(objXml.Xml会社名, str会社名)
            ' 触らない項目（空の項目も）は元のまま
            Dim str会社番号() As String = FrmH1201MT_設定.fnc項目分割(objXml.Xml会社番号).Take(14).ToArray()
            ' Joining an untouched split must give back the original string, which the assertion
            ' on 会社番号 below checks.
            objXml.Xml会社番号 = FrmH1201MT_設定.fnc項目結合(objXml.Xml会社番号, str会社番号)
            ' Xml住所1 was never set, and New String(13) {} is 14 Nothing elements. The assertion
            ' below expects this to stay Nothing rather than becoming a string of empty columns.
            objXml.Xml住所1 = FrmH1201MT_設定.fnc項目結合(objXml.Xml住所1, New String(13) {})
            FrmH1201MT_設定.sub画面定義_Write(strFile, objXml)

            Dim objBack As XmlData = FrmH1201MT_設定.fnc画面定義_Read(strFile)
            ' The expected value swaps only the first value. " :,0000,020," occurs once in
            ' mstr価格設定1, so Replace changes exactly that column, giving " :,0009,020,".
            Assert.Equal(mstr価格設定1.Replace(" :,0000,020,", " :,0009,020,"), objBack.Xml価格設定1)
            Assert.Equal(mstr会社名.Replace(",0001,0000,      ,", ",0001,0000,ABC商事,"), objBack.Xml会社名)
            Assert.Equal(mstr会社番号, objBack.Xml会社番号)
            Assert.Null(objBack.Xml住所1)
        Finally
            Directory.Delete(strDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ダイアログ_キャンセルは変えず_OKは書き戻す()
        Dim strDir As String = fnc一時フォルダ()
        ' Both globals are saved here and restored in Finally, so the dialog test does not leak
        ' its temp path or its Nothing connection into other tests.
        Dim strOldPath As String = gstrAPL_PATH
        Dim objOldDB = gobjCommDB
        Try
            Dim strFile As String = fnc見本作成(strDir)
            Dim bytBefore As Byte() = File.ReadAllBytes(strFile)
            ' Pointing the application path at the temp folder makes the form load and save the
            ' sample file made above.
            gstrAPL_PATH = strDir
            gobjCommDB = Nothing
            ' パスは \INI\… なので MONO_IOMAP=all が要る（無いと Load のメッセージで止まる）
            Assert.True(File.Exists(FrmH1201MT_設定.fnc画面定義_File()), "MONO_IOMAP=all で実行すること")

            ' キャンセル：セルを変えてもファイルはそのまま
            Using frm As New FrmH1201MT_設定
                frm.Show()
                Dim dgv As DataGridView = frm.Controls.OfType(Of DataGridView)().First()
                Assert.Equal(40, dgv.Rows.Count)
                Assert.Equal("価格設定1", dgv.Rows(19).Cells(0).Value)
                Assert.Equal("0000", dgv.Rows(19).Cells(2).Value)
                dgv.Rows(19).Cells(2).Value = "0009"
                fncボタン(frm, "キャンセル").PerformClick()
                ' Cancel only hides the form. The file check after the Using block confirms that
                ' the edited cell was not written.
                Assert.False(frm.Visible)
            End Using
            Assert.Equal(bytBefore, File.ReadAllBytes(strFile))

            ' ＯＫ：変えたセルだけが書き戻される
            Using frm As New FrmH1201MT_設定
                frm.Show()
                Dim dgv As DataGridView = frm.Controls.OfType(Of DataGridView)().First()
                ' Row 19 is 価格設定1, and cell 2 holds its first value, shown as "0000" in the first
                ' dialog.
                dgv.Rows(19).Cells(2).Value = "0009"
                fncボタン(frm, "OK").PerformClick()
                Assert.Equal(DialogResult.OK, frm.DialogResult)
            End Using
            Dim objBack As XmlData = FrmH1201MT_設定.fnc画面定義_Read(strFile)
            Assert.Equal(mstr価格設定1.Replace(" :,0000,020,", " :,0009,020,"), objBack.Xml価格設定1)
            Assert.Equal(mstr会社名, objBack.Xml会社名)
            ' A field that was unset before the dialog opened is still unset after OK, so saving
            ' writes no values for it.
            Assert.Null(objBack.Xml法人番号)
        Finally
            gstrAPL_PATH = strOldPath
            gobjCommDB = objOldDB
            Directory.Delete(strDir, True)
        End Try
    End Sub

    Private Function fncボタン(ByVal frm As Form, ByVal strText As String) As Button
        ' The search looks only at buttons inside Panels placed directly on the form. First throws
        ' if no button has exactly this text.
        Return frm.Controls.OfType(Of Panel)().SelectMany(Function(p) p.Controls.OfType(Of Button)()).First(Function(b) b.Text = strText)
    End Function

End Class
