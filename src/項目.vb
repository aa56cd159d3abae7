'===============================================================================
'   項目 : 画面定義の 1 項目分（sub各項目定義変換処理 が XmlData から詰める）
'===============================================================================
Public Structure 項目
    Public mstrName As String           '項目名称
    Public mintLevel As Integer         'レベル
    Public mintTag As Integer           'タグ(入力制限番号)
    Public mintLine As Integer          '行
    Public mintPos1 As Integer          '位置1(ラベル)
    Public mintPos2 As Integer          '位置2(入力ボックス)
    Public mintPos3 As Integer          '位置3(コメント)
    Public mintPos4 As Integer          '位置4
    Public mintIndex As Integer         '要素(入力順序)
    Public mintTabStop As Integer       'タブストップ
    Public mintHome As Integer          'HOME 検索マスタ
    Public mstrNewSet As String         '新規時の初期値
    Public mstrMemo1 As String          'ガイド
    Public mstrMemo2 As String          'メモ
End Structure
