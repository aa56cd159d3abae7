'===============================================================================
'   店舗マスタ clsTENPO.mclsTENPO
'   代用品: この画面は接続と共通処理を渡すだけで、店舗マスタの処理は使わない
'===============================================================================
Namespace clsTENPO

    ''' <summary>
    ''' Carries only a connection and a common-processing object; it has no methods.
    ''' </summary>
    Public Class mclsTENPO

        Public mcnnMate As Npgsql.NpgsqlConnection                      'データベース接続
        Public mobjcommDB As cls共通処理.clsCommDB                       '共通処理

    End Class

End Namespace
