'===============================================================================
'   FrmH1201MT_設定 : 画面定義の設定ダイアログ（F17 設定）
'   INI\H1201MT_システムマスタメンテ.xml の 40 項目を 1 行 1 項目で一覧表示し、
'   カンマ区切りの各フィールドを編集させる。ＯＫで同じファイルへ書き戻し、
'   キャンセルはファイルに触れずに閉じる。
'===============================================================================
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Load turns each XmlData field into one grid row, split into the columns named by mstr列名; OK
''' checks only the changed cells, merges each row back with fnc項目結合 and rewrites the file. Rows are
''' matched to fields and to mstr元項目 by index alone.
''' </summary>
Public Class FrmH1201MT_設定
    Inherits System.Windows.Forms.Form

#Region " 変数・定数定義 "

    ''' <summary>
    ''' Appended straight to a directory string in fnc画面定義_File, so that string supplies the folder
    ''' and this supplies the leading backslash.
    ''' </summary>
    Private Const mstr画面定義_File As String = "\INI\H1201MT_システムマスタメンテ.xml"

    '一覧に出すフィールド（エントリの先頭から順に。これより後ろのフィールドはそのまま引き継ぐ）
    Private Shared ReadOnly mstr列名() As String = {"名称", "レベル", "タグ", "行", "位置1", "位置2", "位置3", "位置4",
                                                   "要素", "タブ順", "HOME", "新規値", "ガイド", "メモ"}
    '数値でなければならないフィールド（sub各項目定義変換処理 が Integer に変換する レベル～HOME）
    Private Const mint数値_From As Integer = 1
    ''' <summary>
    ''' With 0-based indexes into mstr列名, 1 to 10 run from レベル to HOME; the same range sets the
    ''' 50-pixel widths and the numeric check in fnc入力チェック.
    ''' </summary>
    Private Const mint数値_To As Integer = 10

    Private mstrXml画面定義_File As String          '編集中の画面定義ファイル
    Private mXml画面定義 As XmlData                  '読み込んだ画面定義
    ''' <summary>
    ''' Parallel to the grid rows and to fnc項目一覧; OK compares cells against these strings to find
    ''' what changed and passes them to fnc項目結合 to keep the trailing fields.
    ''' </summary>
    Private mstr元項目() As String                   '読み込んだ時の各エントリ（項目順）

    Private WithEvents dgv項目 As DataGridView
    Private WithEvents btnOK As Button
    Private WithEvents btnキャンセル As Button

#End Region

#Region " 画面作成 "

    Public Sub New()

        Dim pnlボタン As New Panel
        Dim intI As Integer

        Me.Text = "画面定義設定  H1201MT_システムマスタメンテ"
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New System.Drawing.Size(1200, 640)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        dgv項目 = New DataGridView
        With dgv項目
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2

            '項目（XmlData のフィールド名から Xml を除いたもの）は読み取り専用
            .Columns.Add("項目", "項目")
            .Columns(0).ReadOnly = True
            .Columns(0).Frozen = True
            .Columns(0).Width = 130
            .Columns(0).DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control

            For intI = 0 To mstr列名.Length - 1
                .Columns.Add("col" & mstr列名(intI), mstr列名(intI))
                .Columns(intI + 1).SortMode = DataGridViewColumnSortMode.NotSortable
                ' For example intI 1 (レベル) becomes column 2 at width 50, while intI 11 (新規値)
                ' becomes column 12 at width 70.
                If intI >= mint数値_From AndAlso intI <= mint数値_To Then
                    .Columns(intI + 1).Width = 50
                Else
                    .Columns(intI + 1).Width = 70
                End If
            Next
            ' No column is sortable, so the rows stay in field order; OK maps row intI to field
            ' intI and would write values into the wrong fields if the rows were reordered.
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).Width = 150            '名称
            ' These indexes are fixed: column 1 is 名称 (mstr列名 index 0) and column 13 is ガイド (index
            ' 12), so reordering mstr列名 means moving them too.
            .Columns(13).Width = 420           'ガイド
        End With

        btnOK = New Button
        With btnOK
            .Text = "OK"
            .Size = New System.Drawing.Size(100, 30)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' With the 1200-pixel client width the buttons sit at x 980 and 1090, and the Right
            ' anchor keeps that 10-pixel gap from the panel edge when the form is resized.
            .Location = New System.Drawing.Point(Me.ClientSize.Width - 220, 8)
        End With

        btnキャンセル = New Button
        With btnキャンセル
            .Text = "キャンセル"
            .Size = New System.Drawing.Size(100, 30)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            .Location = New System.Drawing.Point(Me.ClientSize.Width - 110, 8)
            .DialogResult = DialogResult.Cancel
        End With

        'ボタンは右端に付けるので、パネルを先にフォームの幅にしておく
        pnlボタン.Size = New System.Drawing.Size(Me.ClientSize.Width, 46)
        pnlボタン.Dock = DockStyle.Bottom
        pnlボタン.Controls.Add(btnOK)
        pnlボタン.Controls.Add(btnキャンセル)

        Me.Controls.Add(dgv項目)
        ' Docking works through the controls from the last added to the first, so the panel takes
        ' the bottom strip and the grid, added first, fills what is left.
        Me.Controls.Add(pnlボタン)
        ' Escape clicks btnキャンセル, which closes through sub終了 without touching the file.
        Me.CancelButton = btnキャンセル

    End Sub

#End Region

#Region " イベント "

    ''' <summary>
    ''' Shadows, not Overrides, so the focus is given back only when the call is made through a
    ''' FrmH1201MT_設定 reference, not through a Form variable.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        '-------------------------------------------------------------------------------
        '   機能      : 設定画面の表示
        '   機能説明  : 閉じた時に呼び出し元の入力項目へフォーカスを戻す
        '               （Mono はキー入力が呼び出し元へ戻らないため）
        '-------------------------------------------------------------------------------
        Dim con項目 As Control = Application.OpenForms.Cast(Of Form).Last(Function(f) f IsNot Me And f.Visible).ActiveControl

        ' Blocks until the dialog closes; the control captured above is then focused again.
        ShowDialog = MyBase.ShowDialog()
        If con項目 IsNot Nothing Then
            con項目.Focus()
        End If
    End Function

    Private Sub FrmH1201MT_設定_Load(sender As Object, e As EventArgs) Handles Me.Load
        '-------------------------------------------------------------------------------
        '   機能      : 画面定義を読み込んで一覧に表示する
        '   返り値    : なし
        '   機能説明  : ファイルが無い・読めない時はメッセージを出して閉じる
        '-------------------------------------------------------------------------------

        Dim objField() As System.Reflection.FieldInfo
        Dim strValues() As String
        Dim intI As Integer
        Dim intJ As Integer

        mstrXml画面定義_File = fnc画面定義_File()

        If File.Exists(mstrXml画面定義_File) = False Then
            MsgBox("画面定義ファイルがありません。" & vbCrLf & mstrXml画面定義_File, MsgBoxStyle.Exclamation, Me.Text)
            ' Load is still running here, so sub終了 closes later; ShowDialog then returns Abort.
            Call sub終了(DialogResult.Abort, True)
            Exit Sub
        End If

        Try
            mXml画面定義 = fnc画面定義_Read(mstrXml画面定義_File)
        Catch ex As Exception
            MsgBox("画面定義ファイルが読めません。" & vbCrLf & mstrXml画面定義_File & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            Call sub終了(DialogResult.Abort, True)
            Exit Sub
        End Try

        objField = fnc項目一覧()
        ' XmlData has 40 matching fields, so this holds 40 entries, one per row.
        ReDim mstr元項目(objField.Length - 1)

        For intI = 0 To objField.Length - 1
            ' An entry can be Nothing; fnc項目分割 then returns no fields and the loop below fills
            ' every cell with "".
            mstr元項目(intI) = CType(objField(intI).GetValue(mXml画面定義), String)
            strValues = fnc項目分割(mstr元項目(intI))

            dgv項目.Rows.Add()
            ' Mid is 1-based, so starting at 4 drops the "Xml" prefix: Xml会社番号 shows as 会社番号.
            dgv項目.Rows(intI).Cells(0).Value = Mid(objField(intI).Name, 4)
            For intJ = 0 To mstr列名.Length - 1
                If intJ < strValues.Length Then
                    dgv項目.Rows(intI).Cells(intJ + 1).Value = strValues(intJ)
                Else
                    dgv項目.Rows(intI).Cells(intJ + 1).Value = ""
                End If
            Next
        Next

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        '-------------------------------------------------------------------------------
        '   機能      : 一覧の内容を画面定義へ戻してファイルへ書き込み、閉じる
        '   返り値    : なし
        '   機能説明  : 変更の無いエントリは読み込んだ文字列のまま書き戻す
        '-------------------------------------------------------------------------------

        Dim objField() As System.Reflection.FieldInfo
        Dim strValues(mstr列名.Length - 1) As String
        Dim strOld() As String
        Dim strNew As String
        Dim strErr As String
        Dim intI As Integer
        Dim intJ As Integer

        ' Nothing when Load could not read the file; the form is already closing, so OK does
        ' nothing.
        If mXml画面定義 Is Nothing Then
            Exit Sub
        End If

        '編集中のセルを確定する
        dgv項目.EndEdit()

        '変えたセルだけ入力チェックする（一つでも駄目なら何も書かない）
        For intI = 0 To mstr元項目.Length - 1
            strOld = fnc項目分割(mstr元項目(intI))
            For intJ = 0 To mstr列名.Length - 1
                strNew = Convert.ToString(dgv項目.Rows(intI).Cells(intJ + 1).Value)
                ' A cell past the end of the original entry compares with "", so a blank cell
                ' there counts as unchanged; values that were already in the file are not
                ' rechecked unless edited.
                If strNew <> If(intJ < strOld.Length, strOld(intJ), "") Then
                    strErr = fnc入力チェック(intJ, strNew)
                    If strErr <> "" Then
                        ' Moving CurrentCell selects the cell in error for the operator; nothing
                        ' has been written yet.
                        dgv項目.CurrentCell = dgv項目.Rows(intI).Cells(intJ + 1)
                        MsgBox(dgv項目.Rows(intI).Cells(0).Value & " の " & strErr, MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If
                End If
            Next
        Next

        objField = fnc項目一覧()
        For intI = 0 To objField.Length - 1
            For intJ = 0 To mstr列名.Length - 1
                strValues(intJ) = Convert.ToString(dgv項目.Rows(intI).Cells(intJ + 1).Value)
            Next
            ' Rows with no change get their original string back, Nothing included, so only edited
            ' entries differ in the output.
            objField(intI).SetValue(mXml画面定義, fnc項目結合(mstr元項目(intI), strValues))
        Next

        Try
            ' The file is overwritten in full; if writing fails, the dialog stays open with
            ' mXml画面定義 already holding the merged entries.
            Call sub画面定義_Write(mstrXml画面定義_File, mXml画面定義)
        Catch ex As Exception
            MsgBox("画面定義ファイルに書き込めません。" & vbCrLf & mstrXml画面定義_File & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End Try

        Call sub終了(DialogResult.OK, False)

    End Sub

    Private Sub btnキャンセル_Click(sender As Object, e As EventArgs) Handles btnキャンセル.Click
        '-------------------------------------------------------------------------------
        '   機能      : ファイルに触れずに閉じる
        '   返り値    : なし
        '   機能説明  :
        '-------------------------------------------------------------------------------

        Call sub終了(DialogResult.Cancel, False)

    End Sub

#End Region

#Region " 画面定義の読み書き "

    '-------------------------------------------------------------------------------
    '   機能      : 変えたフィールドの入力チェック
    '   返り値    : エラーの内容（正しければ ""）
    '   機能説明  : カンマはフィールドの区切りなので使えない。レベル～HOME は整数で
    '               なければ画面が定義を読めない（sub各項目定義変換処理 の CType）
    '-------------------------------------------------------------------------------
    Public Shared Function fnc入力チェック(ByVal intField As Integer, ByVal strValue As String) As String

        Dim intDummy As Integer

        ' The comma check applies to every column, since a comma would split the entry into an
        ' extra field on the next read.
        If strValue.Contains(",") = True Then
            Return mstr列名(intField) & " にカンマ（,）は入力できません。"
        End If

        ' Trim lets " 5 " pass, but a blank numeric field fails, because TryParse rejects "".
        If intField >= mint数値_From AndAlso intField <= mint数値_To _
           AndAlso Integer.TryParse(strValue.Trim, intDummy) = False Then
            Return mstr列名(intField) & " は数字で入力してください。"
        End If

        Return ""

    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 画面定義ファイルの場所
    '   返り値    : ファイルのフルパス
    '   機能説明  : subXml_画面定義_Read と同じ決め方。システム区分 1 でシステム
    '               フォルダに有ればそれ、それ以外は実行パスの INI
    '-------------------------------------------------------------------------------
    Public Shared Function fnc画面定義_File() As String

        ' Only system type 1 looks in the system folder, and only if the file exists there; every
        ' other case, including a missing gobjCommDB, returns the application-path file even when
        ' that file does not exist.
        If gobjCommDB IsNot Nothing AndAlso gobjCommDB.gintSYS_TYPE = 1 Then
            If File.Exists(gobjCommDB.mstrSYSTEM_DIR & mstr画面定義_File) = True Then
                Return gobjCommDB.mstrSYSTEM_DIR & mstr画面定義_File
            End If
        End If

        Return gstrAPL_PATH & mstr画面定義_File

    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 画面定義ファイルの読込み
    '   返り値    : 読み込んだ XmlData
    '   機能説明  : Shift_JIS の XmlSerializer 形式（読めない時は例外）
    '-------------------------------------------------------------------------------
    Public Shared Function fnc画面定義_Read(ByVal strFile As String) As XmlData

        Dim objSerializer As New XmlSerializer(GetType(XmlData))

        ' The Using block disposes the reader whether Deserialize returns or throws, and the
        ' exception reaches Load's Catch.
        Using myStreamReader As New StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Return CType(objSerializer.Deserialize(myStreamReader), XmlData)
        End Using

    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 画面定義ファイルの書込み
    '   返り値    : なし
    '   機能説明  : Shift_JIS で上書きする（subXML_NoFile と同じ形式）
    '-------------------------------------------------------------------------------
    Public Shared Sub sub画面定義_Write(ByVal strFile As String, ByVal objXml As XmlData)

        Dim objSerializer As New XmlSerializer(GetType(XmlData))

        ' False means overwrite rather than append.
        Using mysr As New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            objSerializer.Serialize(mysr, objXml)
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 画面定義の 40 項目
    '   返り値    : XmlData の Xml～ フィールド（宣言順＝画面の項目順）
    '   機能説明  : メタデータトークン順に並べて宣言順を保証する
    '-------------------------------------------------------------------------------
    Public Shared Function fnc項目一覧() As System.Reflection.FieldInfo()

        ' GetFields does not promise declaration order, so sorting by MetadataToken restores it;
        ' only public String fields whose names begin with "Xml" become rows.
        Return GetType(XmlData).GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance) _
                               .Where(Function(f) f.FieldType Is GetType(String) AndAlso f.Name.StartsWith("Xml")) _
                               .OrderBy(Function(f) f.MetadataToken) _
                               .ToArray()

    End Function

    '-------------------------------------------------------------------------------
    '   機能      : エントリをフィールドに分ける
    '   返り値    : カンマで区切った全フィールド（エントリが Nothing なら 0 個）
    '   機能説明  : 空白は削らない（書き戻した時に元の文字列のままにするため）
    '-------------------------------------------------------------------------------
    Public Shared Function fnc項目分割(ByVal strEntry As String) As String()

        If strEntry Is Nothing Then
            Return New String() {}
        End If

        ' Split keeps empty fields and spaces: "名, 1,,x" gives four fields, including " 1" and "".
        ' An empty string gives one empty field.
        Return strEntry.Split(","c)

    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 編集したフィールドをエントリに戻す
    '   返り値    : 新しいエントリ
    '   機能説明  : strValues を元のエントリの先頭から重ね、後ろのフィールドは元のまま
    '               残して "," で繋ぐ。どこも変わっていなければ元の文字列（Nothing も
    '               含めて）をそのまま返す
    '-------------------------------------------------------------------------------
    Public Shared Function fnc項目結合(ByVal strOriginal As String, ByVal strValues() As String) As String

        Dim lstField As New List(Of String)(fnc項目分割(strOriginal))
        Dim blnChange As Boolean = False
        Dim intI As Integer

        For intI = 0 To strValues.Length - 1
            ' Nothing on either side counts as "", so a Nothing cell matches a missing or empty
            ' field.
            If String.Equals(If(strValues(intI), ""), If(intI < lstField.Count, lstField(intI), "")) = False Then
                blnChange = True
            End If
        Next

        If blnChange = False Then
            ' Returning the original, rather than a rejoined copy, keeps an unchanged Nothing
            ' entry as Nothing.
            Return strOriginal
        End If

        ' For example, original "名,1,2" with a change pads to 14 fields and joins them with 13
        ' commas; an original of 16 fields keeps fields 15 and 16 unchanged.
        Do While lstField.Count < strValues.Length
            lstField.Add("")
        Loop
        For intI = 0 To strValues.Length - 1
            lstField(intI) = If(strValues(intI), "")
        Next

        Return String.Join(",", lstField)

    End Function

#End Region

    Private Sub sub終了(ByVal objResult As DialogResult, ByVal blnLoad As Boolean)
        '-------------------------------------------------------------------------------
        '   機能      : ダイアログを閉じる
        '   返り値    : なし
        '   機能説明  : Load の途中からは表示が済んでから閉じる（BeginInvoke）
        '-------------------------------------------------------------------------------

        Me.DialogResult = objResult
        If blnLoad = True Then
            ' DialogResult is set first so ShowDialog returns it; the Close is queued until the
            ' Load handler has finished.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        Else
            Me.Close()
        End If

    End Sub

End Class
