'===============================================================================
'   郵便番号マスタ clsZIPMF.mclsZIPMF
'   テーブル zipmf から郵便番号(7桁の数値)の住所を引く
'===============================================================================
Namespace clsZIPMF

    ''' <summary>
    ''' Looks up the two address lines for a postal code. The caller sets mudtZIPMF(0).mintCD and
    ''' calls fnc郵便番号_get, which fills mstrNM1 and mstrNM2 in the same element.
    ''' </summary>
    Public Class mclsZIPMF

        '---------------------------------------------------------------------------
        '   zipmf の1行
        '---------------------------------------------------------------------------
        Public Structure Data
            Public mintCD As Integer            '郵便番号(1234567)
            Public mstrNM1 As String            '住所1
            Public mstrNM2 As String            '住所2
        End Structure

        Public mudtZIPMF() As Data                                      '対象レコード(0 番を使う)
        Public mcnnMate As Npgsql.NpgsqlConnection                      'データベース接続
        Public mobjcommDB As cls共通処理.clsCommDB                       '共通処理

        Public Sub New()
            ' One element so index 0 exists before the first lookup; its strings start as Nothing.
            mudtZIPMF = New Data(0) {}
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : 郵便番号読込
        '   返り値    : True=あり  False=なし/エラー
        '   機能説明  : mudtZIPMF(0).mintCD の住所を mstrNM1・mstrNM2 に入れる(NULL は "")
        '-------------------------------------------------------------------------------
        Public Function fnc郵便番号_get() As Boolean
            Try
                Using cmd As New Npgsql.NpgsqlCommand("select nm1, nm2 from zipmf where cd = @cd", mcnnMate)
                    cmd.Parameters.AddWithValue("cd", mudtZIPMF(0).mintCD)
                    Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                        ' No row returns False and leaves mstrNM1 and mstrNM2 as they were, so
                        ' they hold the looked-up address only after True.
                        If rdr.Read() = False Then
                            Return False
                        End If
                        mudtZIPMF(0).mstrNM1 = If(rdr.IsDBNull(0), "", rdr.GetString(0))
                        mudtZIPMF(0).mstrNM2 = If(rdr.IsDBNull(1), "", rdr.GetString(1))
                    End Using
                End Using
            Catch ex As Exception
                ' An error returns False too, exactly as a missing row does.
                Return False
            End Try

            Return True
        End Function

    End Class

End Namespace
