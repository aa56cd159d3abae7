' Declares the input text boxes of this partial form and, when the form closes, runs its shutdown
' sequence. The shutdown writes the current settings into the XML initial-settings object, calls
' the common end routine, closes the connection held by gobjCommDB and then clears the shared
' global objects. The steps depend on their order: every step that reads through gobjCommDB has to
' run before that reference is set to Nothing.
Option Strict Off
Option Explicit On
Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each field is declared WithEvents, so handlers elsewhere in the class can attach to its
    ''' events with Handles clauses.
    ''' </summary>
    Private WithEvents txt会社番号 As NnsTextBox.NnsTextBox
    Private WithEvents txt会社名 As NnsTextBox.NnsTextBox
    Private WithEvents txt郵便番号 As NnsTextBox.NnsTextBox
    Private WithEvents txt住所1 As NnsTextBox.NnsTextBox
    Private WithEvents txt住所2 As NnsTextBox.NnsTextBox
    Private WithEvents txt電話番号 As NnsTextBox.NnsTextBox
    Private WithEvents txtＦＡＸ As NnsTextBox.NnsTextBox
    Private WithEvents txt元号名 As NnsTextBox.NnsTextBox
    Private WithEvents txt暦差 As NnsTextBox.NnsTextBox
    Private WithEvents txt締日 As NnsTextBox.NnsTextBox
    Private WithEvents txt期首 As NnsTextBox.NnsTextBox
    Private WithEvents txt発注連番 As NnsTextBox.NnsTextBox
    Private WithEvents txt仕入連番 As NnsTextBox.NnsTextBox
    Private WithEvents txtタグ連番 As NnsTextBox.NnsTextBox
    Private WithEvents txt移動連番 As NnsTextBox.NnsTextBox
    Private WithEvents txt売上連番 As NnsTextBox.NnsTextBox
    Private WithEvents txt請求連番 As NnsTextBox.NnsTextBox
    Private WithEvents txt棚卸連番 As NnsTextBox.NnsTextBox
    Private WithEvents txtロス破棄 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定1 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定2 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定3 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定4 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定5 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定6 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定7 As NnsTextBox.NnsTextBox
    Private WithEvents txt価格設定8 As NnsTextBox.NnsTextBox
    Private WithEvents txt自動更新開始時間 As NnsTextBox.NnsTextBox
    Private WithEvents txtジャーナル場所 As NnsTextBox.NnsTextBox
    Private WithEvents txt入力禁止日_仕入 As NnsTextBox.NnsTextBox
    Private WithEvents txt入力禁止日_売上 As NnsTextBox.NnsTextBox
    Private WithEvents txt総額表示端数処理 As NnsTextBox.NnsTextBox
    Private WithEvents txt発注伝票行数 As NnsTextBox.NnsTextBox
    Private WithEvents txt仕入伝票行数 As NnsTextBox.NnsTextBox
    Private WithEvents txt移動伝票行数 As NnsTextBox.NnsTextBox
    Private WithEvents txt売上伝票行数 As NnsTextBox.NnsTextBox
    Private WithEvents txt棚卸伝票行数 As NnsTextBox.NnsTextBox
    Private WithEvents txt特売売価限度 As NnsTextBox.NnsTextBox
    Private WithEvents txt複数税率 As NnsTextBox.NnsTextBox
    Private WithEvents txt法人番号 As NnsTextBox.NnsTextBox

#Region " フォーム終了 "
    '-----------------------------------------------------------------------
    ' 機能      :フォームクローズ処理
    ' 返り値    :なし
    ' 機能説明  :フォーム終了時の処理
    '-----------------------------------------------------------------------
    Private Sub mFrmH1201MT_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '初期設定を記憶
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "000000")
        ' The format "0" writes the level with no padding, so 3 becomes "3". The staff number just
        ' above is padded to six digits, so 42 becomes "000042".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")       '担当用レベル
        ' The last CSV output path is copied back into the settings, so its value at close is the
        ' one stored.
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast 'CSV最終出力Pathを保持

        '共通処理クラス終了
        Call gobjCommDB.psb共通終了()                           '共通処理規定の終了
        ' The connection is reached through gobjCommDB, so it is closed here, before gobjCommDB is
        ' cleared below.
        gobjCommDB.mcnnMate.Close()

        '======================================================================================================
        'グローバル変数開放　開放しないと正常に消えない
        gobjCommDB = Nothing
        ' The remaining globals are cleared after gobjCommDB, once nothing else in this handler
        ' needs them.
        gobjSystm = Nothing
        gobjTenpo = Nothing
        gobjTanto = Nothing
        gobjZipmf = Nothing
        ' gFrmMs_Get is cleared along with the shared objects.
        gFrmMs_Get = Nothing
        '======================================================================================================
    End Sub
#End Region

End Class
