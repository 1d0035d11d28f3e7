Option Strict Off
Option Explicit On

Imports Npgsql

'************************************************************************************************
'　プログラム名  ：予約売変入力処理(MT0573) 共通モジュール
'************************************************************************************************
Module modMT0573

#Region "列挙・構造体"
    Public Enum 処理Mode
        新規
        変更
        削除
        Free
    End Enum

    ''' <summary>キー項目 (gudt項目Data の添字)</summary>
    Public Enum KeyCtrl
        店舗 = 2
        予約番号 = 3
        特売名称 = 4
        適用日付 = 5
    End Enum

    Public Enum enmRowDelete
        none = 0
        delete = 1
    End Enum

    ''' <summary>マスター検索のマスター番号</summary>
    Public Enum gESMaster
        Tenpo = 3
        BUMON = 4
        SIIRE = 7
        TANTO = 14
        TENBETU = 28
        TENBETU_MID = 29
    End Enum

    ''' <summary>画面項目定義 (名称,レベル,初期化,順序,TabStop,Focus,既定値,ガイド1,ガイド2)</summary>
    Public Structure 項目
        Dim strName As String
        ''' <summary>
        ''' 0 means the item is hidden; frmMT0573_設定 writes 0 when 表示 is unchecked and keeps 1 or
        ''' more otherwise.
        ''' </summary>
        Dim intLevel As Integer
        Dim intInit As Integer
        Dim intIndex As Integer
        Dim intTabStop As Integer
        Dim intFocus As Integer
        Dim strNewSet As String
        Dim strMemo1 As String
        Dim strMemo2 As String
    End Structure

    ''' <summary>明細の商品情報 (表示・税計算用)</summary>
    Public Structure 明細Etc
        Dim strJAN_NM As String
        Dim intBumon As Integer
        Dim intTax As Integer
        Dim intMaker As Integer
        Dim strHinban As String
        Dim intColor As Integer
        Dim intSize As Integer
        Dim intClass As Integer
        Dim decDKIN_SYOHN As Decimal
        Dim decUKIN_SYOHN As Decimal
        Dim decDKINS_SYOHN As Decimal
        Dim decUKINS_SYOHN As Decimal
        Dim decTEIKA_SYOHN As Decimal
    End Structure
#End Region

#Region "グローバル変数"
    ''' <summary>
    ''' Must be assigned before fncStartMain, which reads its settings and opens its connection.
    ''' </summary>
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public gstrVER As String = ""
    Public gstrAPL_PATH As String = ""
    Public gstrName As String = ""
    Public gstrPGMID As String = "MT0573"
    Public genmMode As 処理Mode

    '初期設定
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gintIni端末 As Integer
    Public gintIni処理店舗 As Integer          '99999 = 全店舗
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    Public gstrIniプリンター As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""

    '会社の税設定
    Public gbln定価_税抜 As Boolean
    Public gstrTaxName As String = ""
    Public gintTaxType As Integer
    Public gint原価_税抜 As Integer
    Public gint端数処理 As Integer
    Public gint値引端数処理 As Integer
    Public gblnErrTax As Boolean

    Public gblnFlgGuidMsg残す As Boolean
    Public gintReadMax As Integer
    ''' <summary>
    ''' Declared with an upper bound of 20, so there are 21 elements (0 to 20); gudtEtc has the same
    ''' bounds, so one detail index addresses both.
    ''' </summary>
    Public gudtMeisai(20) As clsBAIHN2.mclsBAIHN2.Meisai
    Public gudtEtc(20) As 明細Etc
    ''' <summary>
    ''' Elements 0 to 5; only indices 2 to 5 (the KeyCtrl values) are edited by frmMT0573_設定.
    ''' </summary>
    Public gudt項目Data(5) As 項目
    ''' <summary>
    ''' Filled by fncInitDB with columns CD and NM; read by subMF_Index_Get_Tenpo and
    ''' fncGetNM_MyTable.
    ''' </summary>
    Public gdtbTENPO As DataTable
    ''' <summary>
    ''' Replaced on every call of subMF_Index_Get_BaiNM, so it holds the names of the store last
    ''' loaded.
    ''' </summary>
    Public gdtbBAINM As DataTable

    '処理区分の色・表示
    Public gcolB新規 As Color = Color.FromArgb(192, 255, 255)
    Public gcolB変更 As Color = Color.FromArgb(192, 255, 192)
    Public gcolB削除 As Color = Color.FromArgb(255, 192, 192)
    Public gcolBフリー As Color = Color.FromArgb(224, 224, 224)
    Public gcolB印字 As Color = Color.FromArgb(255, 255, 192)
    Public gcolF新規 As Color = Color.Blue
    Public gcolF商品選択 As Color = Color.DarkGreen
    Public gcolF削除 As Color = Color.Red
    Public gcolF取込HT As Color = Color.DarkBlue
    Public gcolF印字 As Color = Color.Black
    Public gstr新規処理 As String = "新規"
    Public gstr変更処理 As String = "変更"
    Public gstr削除処理 As String = "削除"

    '共通オブジェクト
    Public gobjSYOHN As clsSYOHN.mclsSYOHN
    Public gobjBumon As clsBUMON.mclsBUMON
    Public gobjTaxmf As clsTAXMF.mclsTAXMF
    Public gobjBAIHN As clsBAIHN2.mclsBAIHN2
    Public gobjBaiNM As clsBAINM.mclsBAINM
    Public gobjTanto As clsTANTO.mclsTANTO
    Public gobjPassWord As frmPassWord.mFrmPassWord
    Public gFrmMs_Get As frmMS_GET.mFrmMS_GET
    Public gobj共通TAX As cls共通処理.mcls共通処理
    Public gobj共通JAN As cls共通処理.mcls共通処理
    Public gobj共通4Out5In As cls共通処理.mcls共通処理
    Public gobj予約売価適用 As Object
    Public gobj売価差額在庫 As Object
#End Region

    '--------------------------------------------------------------------------------
    '機　能：初期設定の取得、データベース接続と会社名の取得
    '戻り値：False = 続行不可
    '--------------------------------------------------------------------------------
    Public Function fncStartMain() As Boolean
        ' Val takes the leading number and gives 0 for empty or non-numeric text instead of
        ' throwing, so a missing setting becomes 0; CInt then converts the Double result.
        With gobjCommDB.Xml初期設定
            gintIni会社 = CInt(Val(.Xml会社))
            gintIni店舗 = CInt(Val(.Xml店舗))
            gintIni端末 = CInt(Val(.Xml端末))
            gintIni処理店舗 = CInt(Val(.Xml処理店舗))
            glngIni担当者 = CLng(Val(.Xml担当者))
            gintIni担当Level = CInt(Val(.Xml担当Level))
            gstrIniプリンター = .XmlプリンタName
            gstrIniCSV_WRITE_PATHLast = .XmlCSV_WRITE_PATHLast
        End With
        gstrAPL_PATH = My.Application.Info.DirectoryPath

        Try
            ' Opens the shared connection only when it is Closed; fncGetTable and every object
            ' built in fncInitDB need it open.
            If gobjCommDB.mcnnMate.State = ConnectionState.Closed Then gobjCommDB.mcnnMate.Open()
            ' With no matching row, gstrName keeps its previous value ("" at start); if several
            ' rows match, the last one wins.
            For Each dtr As DataRow In fncGetTable("SELECT nm FROM kaisya WHERE cd = @p0", gintIni会社).Rows
                gstrName = dtr("nm").ToString
            Next
        Catch ex As Exception
            MessageBox.Show("データベースに接続できません。" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        Return True
    End Function

    '--------------------------------------------------------------------------------
    '機　能：共通オブジェクトの生成、会社の税設定と店舗の取得
    '戻り値："" = 正常、他は終了するメッセージ
    '--------------------------------------------------------------------------------
    Public Function fncInitDB() As String
        ' Every object below shares this one connection, so fncStartMain must have run and opened
        ' it first.
        Dim cnn As NpgsqlConnection = gobjCommDB.mcnnMate
        gobjSYOHN = New clsSYOHN.mclsSYOHN With {.mcnnMate = cnn}
        gobjBumon = New clsBUMON.mclsBUMON With {.mcnnMate = cnn}
        gobjTaxmf = New clsTAXMF.mclsTAXMF With {.mcnnMate = cnn}
        gobjBAIHN = New clsBAIHN2.mclsBAIHN2 With {.mcnnMate = cnn}
        gobjBaiNM = New clsBAINM.mclsBAINM With {.mcnnMate = cnn}
        gobjTanto = New clsTANTO.mclsTANTO With {.mcnnMate = cnn}
        gobjPassWord = New frmPassWord.mFrmPassWord
        gFrmMs_Get = New frmMS_GET.mFrmMS_GET With {.mcnnMate = cnn}
        gobj共通TAX = New cls共通処理.mcls共通処理
        gobj共通JAN = New cls共通処理.mcls共通処理
        gobj共通4Out5In = New cls共通処理.mcls共通処理

        Try
            ' Only the first row is read.
            Dim dtb As DataTable = fncGetTable("SELECT teika_zeinuki, tax_name, tax_type, genka_zeinuki, hasu, nebiki_hasu FROM kaisya WHERE cd = @p0", gintIni会社)
            If dtb.Rows.Count = 0 Then Return "会社 " & gintIni会社 & " が登録されていません。" & vbCrLf & "プログラムを終了します"
            With dtb.Rows(0)
                ' With Option Strict Off, the Object values are converted implicitly; a DBNull in
                ' any of these columns fails the conversion and ends in the Catch below as a
                ' message.
                gbln定価_税抜 = (.Item("teika_zeinuki") = 1)
                gstrTaxName = .Item("tax_name")
                gintTaxType = .Item("tax_type")
                gint原価_税抜 = .Item("genka_zeinuki")
                gint端数処理 = .Item("hasu")
                gint値引端数処理 = .Item("nebiki_hasu")
            End With
            ' The quoted aliases give columns named CD and NM, the names read by fncGetNM_MyTable,
            ' subSetCombo and frmMT0573_配信.
            gdtbTENPO = fncGetTable("SELECT cd AS ""CD"", nm AS ""NM"" FROM tenpo WHERE kaisya = @p0 ORDER BY cd", gintIni会社)
        Catch ex As Exception
            Return "初期情報の取得エラー" & vbCrLf & ex.Message & vbCrLf & "プログラムを終了します"
        End Try
        Return ""
    End Function

    ''' <summary>Runs a query on the connection with the values bound to @p0, @p1, ...</summary>
    Private Function fncGetTable(ByVal strSQL As String, ByVal ParamArray objValues() As Object) As DataTable
        ' The connection is not opened here and must already be open; any error propagates to the
        ' caller.
        Dim dtb As New DataTable
        Using cmd As New NpgsqlCommand(strSQL, gobjCommDB.mcnnMate)
            For i As Integer = 0 To objValues.Length - 1
                ' Parameters are named p0, p1… in argument order to match @p0, @p1… in the SQL;
                ' AddWithValue infers the type from the value, e.g. an Integer becomes an integer
                ' parameter.
                cmd.Parameters.AddWithValue("p" & i, objValues(i))
            Next
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                ' Load reads every row before the reader is disposed, so the returned table does
                ' not depend on the connection.
                dtb.Load(rdr)
            End Using
        End Using
        Return dtb
    End Function

    '--------------------------------------------------------------------------------
    '機　能：CD,NM の表から名称を取得 (無ければ "未登録")
    '--------------------------------------------------------------------------------
    Public Function fncGetNM_MyTable(ByVal dtbTable As DataTable, ByVal intCD As Integer) As String
        ' A linear scan where the first matching row wins; an empty table or no match gives "未登録".
        For Each dtr As DataRow In dtbTable.Rows
            If CInt(dtr("CD")) = intCD Then Return dtr("NM").ToString
        Next
        Return "未登録"
    End Function

    '--------------------------------------------------------------------------------
    '機　能：店舗コンボの設定 (gdtbTENPO の行順)
    '--------------------------------------------------------------------------------
    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
        ' Relies on gdtbTENPO having been loaded by fncInitDB; combo index i corresponds to table
        ' row i.
        subSetCombo(gdtbTENPO, cbo)
    End Sub

    '--------------------------------------------------------------------------------
    '機　能：店舗の予約売価変更名を gdtbBAINM に読み、コンボを設定 (行順)
    '--------------------------------------------------------------------------------
    Public Sub subMF_Index_Get_BaiNM(ByVal strTenpo As String, ByVal cbo As ComboBox)
        ' Val turns an empty or non-numeric store text into 0, which selects no rows and leaves
        ' the combo empty.
        gdtbBAINM = fncGetTable("SELECT cd AS ""CD"", nm AS ""NM"" FROM bainm WHERE kaisya = @p0 AND tenpo = @p1 ORDER BY cd", _
                                gintIni会社, CInt(Val(strTenpo)))
        ' gdtbBAINM is replaced before the combo is filled, so combo index i still matches
        ' gdtbBAINM row i.
        subSetCombo(gdtbBAINM, cbo)
    End Sub

    Private Sub subSetCombo(ByVal dtbTable As DataTable, ByVal cbo As ComboBox)
        ' Clearing first lets repeated calls replace the list rather than append to it.
        cbo.Items.Clear()
        For Each dtr As DataRow In dtbTable.Rows
            ' {0,5} right-aligns the code in five characters: CD 3 with NM 本店 gives "    3 本店".
            cbo.Items.Add(String.Format("{0,5} {1}", dtr("CD"), dtr("NM")))
        Next
    End Sub

    '--------------------------------------------------------------------------------
    '機　能：メーカー名の取得
    '--------------------------------------------------------------------------------
    Public Function FncMAKER_GET(ByVal intMaker As Integer) As String
        ' Has no Try, so a database error reaches the caller.
        Dim dtb As DataTable = fncGetTable("SELECT nm FROM maker WHERE kaisya = @p0 AND cd = @p1", gintIni会社, intMaker)
        ' An unknown maker gives "", unlike fncGetNM_MyTable, which gives "未登録".
        If dtb.Rows.Count = 0 Then Return ""
        Return dtb.Rows(0)("nm").ToString
    End Function

End Module
