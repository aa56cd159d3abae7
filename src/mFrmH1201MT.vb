' Declares the designer half of a maintenance form: function-key and header panels, one label per
' screen item, and the state the rest of the form class shares. Items are tracked in two arrays
' indexed 0 to 50 and a text box array sized from the item count, under a processing mode taking
' one of seven constant values. Screen definition data is held as XmlData, with an XmlSerializer
' for that type and a Shift_JIS encoding kept beside it.
Imports System.Xml
Imports System.Xml.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class bind to these controls' events through Handles
    ''' clauses, and reassigning a field moves those bindings to the new control.
    ''' </summary>
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lbl会社番号 As System.Windows.Forms.Label
    Friend WithEvents lbl会社名 As System.Windows.Forms.Label
    Friend WithEvents lbl郵便番号 As System.Windows.Forms.Label
    Friend WithEvents lbl住所1 As System.Windows.Forms.Label
    Friend WithEvents lbl住所2 As System.Windows.Forms.Label
    Friend WithEvents lbl電話番号 As System.Windows.Forms.Label
    Friend WithEvents lblMemo1 As System.Windows.Forms.Label
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents lblＦＡＸ As System.Windows.Forms.Label
    Friend WithEvents lbl元号名 As System.Windows.Forms.Label
    Friend WithEvents lbl暦差 As System.Windows.Forms.Label
    Friend WithEvents lbl締日 As System.Windows.Forms.Label
    Friend WithEvents lbl期首 As System.Windows.Forms.Label
    Friend WithEvents lbl発注連番 As System.Windows.Forms.Label
    Friend WithEvents lbl仕入連番 As System.Windows.Forms.Label
    Friend WithEvents lblタグ連番 As System.Windows.Forms.Label
    Friend WithEvents lbl移動連番 As System.Windows.Forms.Label
    Friend WithEvents lbl売上連番 As System.Windows.Forms.Label
    Friend WithEvents lbl請求連番 As System.Windows.Forms.Label
    Friend WithEvents lbl棚卸連番 As System.Windows.Forms.Label
    Friend WithEvents lblロス破棄 As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定1 As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定2 As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定3 As System.Windows.Forms.Label
    Friend WithEvents lbl総額表示端数処理コメント As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定4 As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定5 As System.Windows.Forms.Label
    Friend WithEvents lbl会社コメント As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定6 As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定7 As System.Windows.Forms.Label
    Friend WithEvents lbl価格設定8 As System.Windows.Forms.Label
    Friend WithEvents lbl自動更新開始時間 As System.Windows.Forms.Label
    Friend WithEvents lblジャーナル場所 As System.Windows.Forms.Label
    Friend WithEvents lbl入力禁止日_仕入 As System.Windows.Forms.Label
    Friend WithEvents lbl入力禁止日_売上 As System.Windows.Forms.Label
    Friend WithEvents lbl総額表示端数処理 As System.Windows.Forms.Label
    Friend WithEvents lbl発注伝票行数 As System.Windows.Forms.Label
    Friend WithEvents lbl仕入伝票行数 As System.Windows.Forms.Label
    Friend WithEvents lbl移動伝票行数 As System.Windows.Forms.Label
    Friend WithEvents lbl売上伝票行数 As System.Windows.Forms.Label
    Friend WithEvents lbl棚卸伝票行数 As System.Windows.Forms.Label
    Friend WithEvents lbl特売売価限度 As System.Windows.Forms.Label
    Friend WithEvents lbl複数税率 As System.Windows.Forms.Label
    Friend WithEvents lbl複数税率コメント As System.Windows.Forms.Label
    Friend WithEvents lbl法人番号 As System.Windows.Forms.Label

#Region " 項目情報の宣言 "

	''' <summary>
	''' Holds one of the seven constants below, whose values match the trailing list, so compare
	''' against the names rather than raw numbers.
	''' </summary>
	Private mint処理区分 As Integer		'処理区分(0:フリー 1:新規 2:変更 3:削除 4:出力 5:印字 6:設定)

	Private Const フリー As Integer = 0
	Private Const 新規 As Integer = 1
	Private Const 変更 As Integer = 2
	Private Const 削除 As Integer = 3
	Private Const 出力 As Integer = 4
	Private Const 印字 As Integer = 5
	Private Const 設定 As Integer = 6

	''' <summary>
	''' VB bounds are upper indices, so both arrays have 51 elements, 0 through 50, and any index
	''' valid for one is valid for the other.
	''' </summary>
	Private mudt項目Data(50) As 項目
	Public mbln有効(50) As Boolean

#End Region

#Region " XML関連変数 "

	''' <summary>
	''' Instance initializers run in declaration order, so this is already 40 when cntTextBox is
	''' sized below, and changing it changes that array's length.
	''' </summary>
	Private mintMax_項目 As Integer = 40						'画面項目の数
	Private mstr画面定義_File As String = "\INI\H1201MT_システムマスタメンテ.xml"
	Private mstrXml画面定義_File As String

	''' <summary>
	''' Fetched once per form instance and kept for reuse.
	''' </summary>
	Private Shift_JIS As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
	Public mXml画面定義 As New XmlData

	''' <summary>
	''' Built for XmlData as its root type only.
	''' </summary>
	Dim serializer As New XmlSerializer(GetType(XmlData))

#End Region

#Region " その他宣言 "

	''' <summary>
	''' With mintMax_項目 at 40 this gives 41 slots, 0 through 40.
	''' </summary>
	Private cntTextBox(mintMax_項目) As NnsTextBox.NnsTextBox
	''' <summary>
	''' 25 slots, 0 through 24, so each function-key constant below (largest 17) falls inside the
	''' bounds.
	''' </summary>
	Private Fkey(24) As Boolean

	Private mblnChk_Cancel As Boolean		'チェックリストボタンキャンセルチェック用
	Private mblnERR_On As Boolean
	Private mblnFButton_On As Boolean
	Private mblnMsgErrFlag As Boolean = False

	Private mconCONTROL As New Control
	Private mlbl処理区分 As New Label
	Private mintKaisya As Integer			'"引き継がれた会社コード"
	Private mblnIsInitialized As Boolean

#End Region

#Region " ファンクションキー定数 "

	''' <summary>
	''' The values are gapped (no 2, 4, 10 or 14 to 16), so not every key number has a name here.
	''' </summary>
	Private Const F終了 As Integer = 1
	Private Const F中止 As Integer = 3
	Private Const Fフリー As Integer = 5
	Private Const F新規 As Integer = 6
	Private Const F変更 As Integer = 7
	Private Const F削除 As Integer = 8
	Private Const F出力 As Integer = 9
	Private Const F検索 As Integer = 11
	Private Const F実行 As Integer = 12
	Private Const F担当 As Integer = 13
	Private Const F設定 As Integer = 17

#End Region

    ''' <summary>
    ''' The implicit MyBase.New and the field initializers above run before InitializeComponent, so
    ''' the arrays and serializer already exist when controls are built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose and is skipped when it is Nothing,
        ' while the base form is disposed in both cases.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
