'===============================================================================
'   ヘッダーパネル cntHaedPanel.cntHeadPanel
'   画面上部に画面名(左、大きく)と、プログラムID・バージョン・店舗・端末・担当者(右)を表示する
'===============================================================================
Namespace cntHaedPanel

    ''' <summary>
    ''' Callers write mcntHP_NAME and then call mcntHP_Disp; the labels show only what was in the
    ''' array at the last display call.
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        '表示内容  0:画面名 1:プログラムID 2:バージョン 3:店舗見出し 4:店舗番号
        '          5:端末見出し 6:端末番号 7:担当者見出し 8:担当者コード 9:担当者名
        Public mcntHP_NAME(9) As String

        Private mlblTitle As Label          '画面名
        Private mlblPgm As Label            'プログラムID・バージョン
        Private mlblTenpo As Label          '店舗・端末
        Private mlblTanto As Label          '担当者
        Private mlblLine As Label           '下の区切り線

        Public Sub New()
            '右寄せのラベルが大きさの変更に付いて行くよう、先に大きさを決めてから並べる
            Me.Size = New Size(1012, 96)

            mlblTitle = New Label()
            mlblTitle.Font = New Font(Me.Font.FontFamily, 20.0F, FontStyle.Bold)
            mlblTitle.TextAlign = ContentAlignment.MiddleLeft
            ' Not anchored, so it keeps its left position and fixed width. It ends at 572, just
            ' short of the right-hand labels at 580.
            mlblTitle.SetBounds(12, 22, 560, 48)

            mlblPgm = fncLabel(14)
            mlblTenpo = fncLabel(40)
            mlblTanto = fncLabel(64)

            mlblLine = New Label()
            mlblLine.BackColor = Color.DimGray
            ' Leaves 8 pixels on each side of 1012. With left and right anchors it stretches as
            ' the panel widens.
            mlblLine.SetBounds(8, 90, 996, 2)
            mlblLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            Me.Controls.AddRange(New Control() {mlblTitle, mlblPgm, mlblTenpo, mlblTanto, mlblLine})
            Call mcntHP_Init()
        End Sub

        '右側の1行分のラベル
        Private Function fncLabel(ByVal intTop As Integer) As Label
            Dim lbl As New Label()

            lbl.Font = New Font(Me.Font.FontFamily, 10.5F, FontStyle.Regular)
            lbl.TextAlign = ContentAlignment.MiddleRight
            lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' Spans 580 to 1000, leaving 12 pixels at the right of 1012. Top and right anchors
            ' keep that gap when the panel is resized. Callers place the rows at tops 14, 40 and
            ' 64.
            lbl.SetBounds(580, intTop, 420, 22)
            Return lbl
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 初期化
        '   機能説明  : 表示内容を消す(担当者コードは数値に変換できるよう "0")
        '-------------------------------------------------------------------------------
        Public Sub mcntHP_Init()
            Dim inti As Integer

            For inti = 0 To 9
                mcntHP_NAME(inti) = ""
            Next
            mcntHP_NAME(8) = "0"
            Call mcntHP_Disp()
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : mcntHP_NAME の内容をラベルに表示
        '-------------------------------------------------------------------------------
        Public Sub mcntHP_Disp()
            mlblTitle.Text = mcntHP_NAME(0)
            ' Trim removes only the separators left at the ends by empty parts. After mcntHP_Init,
            ' the staff row shows "0" and the other rows are empty; an empty middle part still
            ' leaves its inner spaces.
            mlblPgm.Text = Trim(mcntHP_NAME(1) & "  " & mcntHP_NAME(2))
            mlblTenpo.Text = Trim(mcntHP_NAME(3) & " " & mcntHP_NAME(4) & "    " & _
                                  mcntHP_NAME(5) & " " & mcntHP_NAME(6))
            mlblTanto.Text = Trim(mcntHP_NAME(7) & " " & mcntHP_NAME(8) & "  " & mcntHP_NAME(9))
        End Sub

    End Class

End Namespace
