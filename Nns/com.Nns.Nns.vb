'===============================================================================
'   共通モジュール com.Nns.Nns
'   各画面で共通に使う処理区分の色・表示文字と、最終入力項目の TabIndex を持つ
'===============================================================================
Namespace com.Nns

    Public Module Nns

#Region " 処理区分の色 "
        Public gcolBフリー As Color = Color.FromArgb(224, 224, 224)     'フリー 背景色
        Public gcolFフリー As Color = Color.Black                       'フリー 文字色
        Public gcolB新規 As Color = Color.FromArgb(192, 224, 255)       '新規 背景色
        Public gcolF新規 As Color = Color.Blue                          '新規 文字色
        Public gcolB変更 As Color = Color.FromArgb(192, 255, 192)       '変更 背景色
        Public gcolF変更 As Color = Color.DarkGreen                     '変更 文字色
        Public gcolB削除 As Color = Color.FromArgb(255, 192, 192)       '削除 背景色
        Public gcolF削除 As Color = Color.Red                           '削除 文字色
        Public gcolB印字 As Color = Color.FromArgb(255, 255, 192)       '印字 背景色
        Public gcolF印字 As Color = Color.Black                         '印字 文字色
#End Region

#Region " 処理区分の表示文字 "
        Public gstrフリー処理 As String = "フリー"
        Public gstr新規処理 As String = "新規"
        Public gstr変更処理 As String = "変更"
        Public gstr削除処理 As String = "削除"
#End Region

        '最後に入力できるテキストボックスの TabIndex（ここを抜けると実行キーへ）
        Public gintLastNns As Integer

    End Module

End Namespace
