' Loads the screen's field definitions into the mudt項目Data array, one element per field, and
' selects all of a TextBox's text when it is clicked. subXml_to_項目Data reads each comma-separated
' definition string from mXml画面定義, splits it, and passes it to sub各項目定義変換処理 with a fixed element
' number from 1 to 40. Element 0 is not filled from XML and only gets its HOME value. mudt項目Data
' must therefore have at least 41 elements before the load runs.
Option Strict On


Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

    '************************************************************
    '   変数定義                                                *
    '************************************************************
    '画面定義情報

    '************************************************************
    '   定数定義                                                *
    '************************************************************
    'Fキー定数定義=================================================

    '************************************************************
    '   XML情報⇒各フィールド定義配列へデータ移送処理          *
    '************************************************************
    Private Sub subXml_to_項目Data()
        ' Element 0 receives only this fixed HOME value, and its other fields are left as they
        ' were; the definitions themselves start at element 1.
        mudt項目Data(0).mintHome = 14

        Dim strData() As String
        ' The element numbers are fixed here, so each definition always lands in the same array
        ' slot. Adding or reordering a field means changing both the XML property used and the
        ' number passed.
        strData = Split(mXml画面定義.Xml会社番号, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml会社名, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml郵便番号, ",")    '項目情報読込み
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml住所1, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml住所2, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml電話番号, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.XmlFAX, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xml元号名, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml暦差, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml締日, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml期首, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 11)

        strData = Split(mXml画面定義.Xml発注連番, ",") '項目情報読込み
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml仕入連番, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xmlタグ連番, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xml移動連番, ",") '項目情報読込み
        Call sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xml売上連番, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xml請求連番, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xml棚卸連番, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xmlロス破棄, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml価格設定1, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml価格設定2, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml価格設定3, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 22)

        strData = Split(mXml画面定義.Xml価格設定4, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xml価格設定5, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 24)

        strData = Split(mXml画面定義.Xml価格設定6, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 25)

        strData = Split(mXml画面定義.Xml価格設定7, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 26)

        strData = Split(mXml画面定義.Xml価格設定8, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 27)

        strData = Split(mXml画面定義.Xml自動更新開始時間, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 28)

        strData = Split(mXml画面定義.Xmlジャーナル場所, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 29)

        strData = Split(mXml画面定義.Xml入力禁止日_仕入, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 30)

        strData = Split(mXml画面定義.Xml入力禁止日_売上, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 31)

        strData = Split(mXml画面定義.Xml総額表示端数処理, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 32)

        strData = Split(mXml画面定義.Xml発注伝票行数, ",")   '項目情報読込み
        Call sub各項目定義変換処理(strData, 33)

        ' From this point on, each definition is loaded only if its property is set. In VB,
        ' comparing a String to Nothing with = is also true for an empty string, so an absent or
        ' blank entry skips the call, and that slot (34 to 40) keeps whatever it already held.
        If mXml画面定義.Xml特売売価限度 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml特売売価限度, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 34)
        End If

        If mXml画面定義.Xml仕入伝票行数 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml仕入伝票行数, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 35)
        End If

        If mXml画面定義.Xml移動伝票行数 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml移動伝票行数, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 36)
        End If

        If mXml画面定義.Xml売上伝票行数 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml売上伝票行数, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 37)
        End If

        If mXml画面定義.Xml棚卸伝票行数 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml棚卸伝票行数, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 38)
        End If

        If mXml画面定義.Xml複数税率 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml複数税率, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 39)
        End If

        If mXml画面定義.Xml法人番号 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml法人番号, ",")   '項目情報読込み
            Call sub各項目定義変換処理(strData, 40)
        End If

    End Sub

    '************************************************************
    '   各項目定義XMLデータを項目構造体配列へ移動処理          *
    '                                                           *
    '   ※HOMEは『完全キー』指定とする                          *
    '                                                           *
    '   <<引き数説明>>                                          *
    '       strData : XML設定情報（文字列配列）                 *
    '       intI    : 各項目定義構造体配列の要素番号            *
    '************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Each definition must split into at least 14 parts, indexes 0 to 13, or the access throws
        ' IndexOutOfRangeException. Parts 1 to 10 must convert to Integer, or CType throws. A
        ' failure part way through leaves the fields assigned before it already changed. For
        ' example, "A,1,2,3,4,5,6,7,8,9,0,X,Y,Z" gives mstrName "A", mintLevel 1 and so on through
        ' mintHome 0, with the last three text parts stored as "X", "Y" and "Z".
        With mudt項目Data(intI)
            ' Only the text parts (0, 11, 12 and 13) are trimmed, so spaces around a comma in the
            ' XML do not end up in the stored names or memos.
            .mstrName = Trim(strData(0))           '項目名称
            .mintLevel = CType(strData(1), Integer)    'レベル
            .mintTag = CType(strData(2), Integer)        'タグ
            .mintLine = CType(strData(3), Integer)         '行
            .mintPos1 = CType(strData(4), Integer)      '位置
            .mintPos2 = CType(strData(5), Integer)      '位置
            .mintPos3 = CType(strData(6), Integer)      '位置
            .mintPos4 = CType(strData(7), Integer)      '位置
            .mintIndex = CType(strData(8), Integer)      '要素
            .mintTabStop = CType(strData(9), Integer) 'タブ順
            ' The HOME value is read from the XML like the other numbers; the header above says it
            ' is given as a 完全キー.
            .mintHome = CType(strData(10), Integer)       'HOME
            .mstrNewSet = Trim(strData(11))               '修正
            .mstrMemo1 = Trim(strData(12))            '業務名称
            .mstrMemo2 = Trim(strData(13))        'プログラム名
        End With
    End Sub

    '************************************************************
    '   マウスクリック処理                                     *
    '************************************************************
    Private Sub subTextBox_MouseClick(sender As Object, e As MouseEventArgs)
        ' The handler has no Handles clause, so it runs only where it is attached with AddHandler.
        ' DirectCast throws InvalidCastException if it is attached to anything other than a
        ' TextBox.
        DirectCast(sender, System.Windows.Forms.TextBox).SelectAll() '全選択
    End Sub

End Class
