'===============================================================================
'   H1201MT システムマスタメンテ  スタートモジュール
'   画面が読み書きするグローバル変数と共通オブジェクトを持ち、Sub Main で
'   それらを生成して mFrmH1201MT を起動する
'===============================================================================
Public Module ModH1201MT_Main

#Region " プログラム情報 "
    ''' <summary>
    ''' Fixed at start-up; the rest of this region is left for other code to fill.
    ''' </summary>
    Public gstrPGMID As String = "H1201MT"             'プログラムID
    Public gstrVER As String                           'バージョン
    Public gstrAPL_PATH As String                      '実行パス
    Public gintSTART_Date As Integer                   '開始日付(yyyymmdd)
    Public gintSTART_Time As Integer                   '開始時間(hhmmss)
#End Region

#Region " 初期設定(Ini)項目 "
    ''' <summary>
    ''' subTANTO_Get looks up operators under this company, not the company being edited.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' subTANTO_OK overwrites this and gintIni担当Level with the operator who was accepted.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    ''' <summary>
    ''' When False, sub実行処理 runs new, change or delete without asking first.
    ''' </summary>
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
#End Region

#Region " 共通オブジェクト "
    ''' <summary>
    ''' fnc画面定義_File checks this for Nothing before reading the system type and folder.
    ''' </summary>
    Public gobjCommDB As cls共通処理.clsCommDB            '共通処理
    Public gobjSystm As clsSYSTM.mclsSYSTM                'システムマスタ
    Public gobjTenpo As clsTENPO.mclsTENPO                '店舗マスタ
    Public gobjTanto As clsTANTO.mclsTANTO                '担当者マスタ
    Public gobjZipmf As clsZIPMF.mclsZIPMF                '郵便番号マスタ
    Public gFrmMs_Get As frmMASTER_GET.frmMs_Get          'マスタ検索画面
    ''' <summary>
    ''' One instance is reused for every password prompt; its VisibleChanged handler clears the
    ''' entry each time.
    ''' </summary>
    Public gobjPassWord As frmMASTER_GET.frmPassWord      'パスワード入力画面
#End Region

    '-------------------------------------------------------------------------------
    '   機能      : プログラム開始
    '   返り値    : なし
    '   機能説明  : 共通オブジェクトを生成し、システムマスタメンテ画面を起動する
    '-------------------------------------------------------------------------------
    Public Sub Main()
        Application.EnableVisualStyles()
        ' Both calls must come before the first window is created, which is why they run ahead of
        ' the form constructors below.
        Application.SetCompatibleTextRenderingDefault(False)

        gobjCommDB = New cls共通処理.clsCommDB
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjTanto = New clsTANTO.mclsTANTO
        gobjZipmf = New clsZIPMF.mclsZIPMF
        gFrmMs_Get = New frmMASTER_GET.frmMs_Get
        gobjPassWord = New frmMASTER_GET.frmPassWord

        ' Every shared object exists before the main form's first event; Run returns when that
        ' form closes.
        Application.Run(New mFrmH1201MT)
    End Sub

End Module
