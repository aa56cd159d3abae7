'===============================================================================
'   画面定義 XmlData
'   INI\H1201MT_システムマスタメンテ.xml を XmlSerializer で読み書きするクラス
'   1 項目 1 文字列（カンマ区切り：名称,レベル,タグ,行,位置1～4,要素,タブ順,HOME,新規値,ガイド,…）
'===============================================================================
Public Class XmlData

    ''' <summary>
    ''' Fields are read in this declaration order (by MetadataToken), so this order is the row order
    ''' of the settings grid, and the text after "Xml" becomes the row label.
    ''' </summary>
    Public Xml会社番号 As String                '01
    Public Xml会社名 As String                 '02
    Public Xml郵便番号 As String                '03
    Public Xml住所1 As String                 '04
    Public Xml住所2 As String                 '05
    Public Xml電話番号 As String                '06
    ''' <summary>
    ''' Labelled "FAX" in the settings grid.
    ''' </summary>
    Public XmlFAX As String                 '07
    Public Xml元号名 As String                 '08
    Public Xml暦差 As String                  '09
    Public Xml締日 As String                  '10
    Public Xml期首 As String                  '11
    Public Xml発注連番 As String                '12
    Public Xml仕入連番 As String                '13
    Public Xmlタグ連番 As String                '14
    Public Xml移動連番 As String                '15
    Public Xml売上連番 As String                '16
    Public Xml請求連番 As String                '17
    Public Xml棚卸連番 As String                '18
    Public Xmlロス破棄 As String                '19
    Public Xml価格設定1 As String               '20
    Public Xml価格設定2 As String               '21
    Public Xml価格設定3 As String               '22
    Public Xml価格設定4 As String               '23
    Public Xml価格設定5 As String               '24
    Public Xml価格設定6 As String               '25
    Public Xml価格設定7 As String               '26
    Public Xml価格設定8 As String               '27
    Public Xml自動更新開始時間 As String            '28
    Public Xmlジャーナル場所 As String             '29
    Public Xml入力禁止日_仕入 As String            '30
    Public Xml入力禁止日_売上 As String            '31
    Public Xml総額表示端数処理 As String            '32
    Public Xml発注伝票行数 As String              '33
    Public Xml特売売価限度 As String              '34
    Public Xml仕入伝票行数 As String              '35
    Public Xml移動伝票行数 As String              '36
    Public Xml売上伝票行数 As String              '37
    Public Xml棚卸伝票行数 As String              '38
    Public Xml複数税率 As String                '39
    ''' <summary>
    ''' Fnc項目一覧 lists public String fields whose names start with "Xml", so adding such a field adds
    ''' a grid row and enlarges mstr元項目.
    ''' </summary>
    Public Xml法人番号 As String                '40

End Class
