' Validates edits in the price-change detail grid (mrsMEISAI), mirrors each row into the
' gudtMeisai (prices) and gudtEtc (product master) arrays, redraws the grid from them, and runs
' the immediate-apply batch jobs. Array slot N always belongs to grid row N - 1, so slot 0 is
' never used, and the grid's last row is a blank entry row captioned "*". A slip is loaded by
' fncGet_1伝票 and then shown by sub表示_1伝票, which sizes both arrays, copies the slip lines, looks up
' each product and draws the grid. Cell edits then pass through fncCheckSet_MrsValue, which
' dispatches on the column key to the JAN lookup or the price setters before writing the new
' values back to the row. fncExec_即時適用 starts two external executables one after the other and
' blocks until each exits.
Imports GrapeCity.Win.ElTabelle
Imports System.Data.OracleClient


Partial Public Class frmMT0573
    Inherits System.Windows.Forms.Form

#Region "変数定義"

    ''↓2020/11/33 ADD Start <2020年 消費税増税対応>-------------------------------------------------------
    ''↑2020/11/33 ADD End   <2020年 消費税増税対応>-------------------------------------------------------


#End Region


#Region "メソッド"

#Region "チェック"

    ''--2016/03/11 Add Start----------->

    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     セル値チェック及び保持配列に格納</summary>
    ''' <param name="sender">
    '''     イベントの発生元</param>
    ''' <returns>
    '''     True:OK False:NG</returns>
    '''--------------------------------------------------------------------------------
    Private Function fncCheckSet_MrsValue(ByVal sender As System.Object) As Boolean

        ' Zero-based grid row being edited; every array access below adds 1 to it.
        Dim intMRow As Integer : intMRow = mrsMEISAI.ActiveMRowIndex       'アクティブセルRowIndex
        Dim strMsg As String : strMsg = ""      'セルに応じたメッセージ処理

        '２次元配列（保持用）に格納
        If gudtMeisai.Length <= mrsMEISAI.MaxMRows Then
            ' Both arrays are grown together once the grid has as many rows as the array has
            ' slots, keeping 20 spare slots. For example, with a Length of 10 and 10 grid rows,
            ' the upper bound becomes 30 (31 slots). This keeps gudtMeisai(intMRow + 1) in range
            ' after a new blank row is added further down.
            ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + 20)
            ReDim Preserve gudtEtc(mrsMEISAI.MaxMRows + 20)
        End If

        '各列のセルCheck
        Select Case mrsMEISAI.ActiveCellKey

            ' A new JAN code is checked in this order: format, unchanged value, duplicate in the
            ' slip, then product master lookup. Only a code that passes all four adds a new blank
            ' row.
            Case "JAN"
                ' JANコード

                ' JANコード or 品番クリア時にJANコードは未入力も許容とする。
                ' (合わせて、JANコードの追加を行えさせる)
                If mrsMEISAI.ActiveCell.Text = "0" Then
                    ' A "0" typed into the trailing blank row is accepted without any lookup, so
                    ' the entry row can be left empty. A "0" on any other row still goes through
                    ' the full check.
                    If intMRow + 1 = mrsMEISAI.MaxMRows Then
                        '処理なし
                        Return True
                    End If
                End If

                ' JANコードのフォーマットチェック
                If fncCheckJAN_Tool(mrsMEISAI.ActiveCell.Text, mblnChk_Cancel) = False Then Return False
                ' The format check has already passed, so the text is converted to Long here.
                ' Re-entering the code already stored for this row skips the lookup, so the master
                ' values are not reloaded over prices that were already edited.
                If gudtMeisai(intMRow + 1).lngJAN = CLng(mrsMEISAI.ActiveCell.Text) Then
                    ' Check正常（値変更なし）
                    Return True
                End If

                ' JANコードの同一明細内 重複チェック
                If fncCheck_RedundantJan(intMRow) >= 0 Then
                    ' fncCheck_RedundantJan shows its own message box before returning the
                    ' matching row, so no second message is shown here.
                    Return False
                End If

                ' JANコードのチェック
                strMsg = fncCell_JAN(intMRow)
                If strMsg <> "" Then
                    ' When mblnChk_Cancel is set, the warning is suppressed and only the False
                    ' result is returned.
                    If mblnChk_Cancel = False Then
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    Return False
                End If

                ' A valid code entered on the trailing blank row makes that row a numbered data
                ' row and appends a new blank "*" row. For example, with MaxMRows = 3 and intMRow
                ' = 2, row 2 gets caption "3", MaxMRows becomes 4 and row 3 gets "*".
                If intMRow + 1 = mrsMEISAI.MaxMRows Then
                    '増やしたら１行空欄追加★★★★★★

                    'RowHeadersMRowCaption表示
                    mrsMEISAI.RowHeaders(intMRow, 0).Caption = (intMRow + 1).ToString

                    mrsMEISAI.MaxMRows += 1
                    mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0).Caption = "*"

                End If

            ' The cell text is converted implicitly to Decimal. No result is checked here, so this
            ' column never rejects the edit.
            Case "NEW_DKIN"
                '新・定価（税抜・税込）

                subCell_DKIN(intMRow, mrsMEISAI.ActiveCell.Text)

            ' This edit fails only when fncCell_UKIN reports a tax calculation error.
            Case "NEW_UKIN"
                '新・売価（税抜・税込）

                If fncCell_UKIN(intMRow, mrsMEISAI.ActiveCell.Text) = False Then Return False


            ' The class text is stored as the row's new class with an implicit conversion to
            ' Integer. No master lookup is made.
            Case "NEW_CLASS"

                gudtMeisai(intMRow + 1).intCLASS = mrsMEISAI.ActiveCell.Text

                ' The flag is set only when another data row follows this one. For example, with
                ' MaxMRows = 5 (rows 0–3 are data, row 4 is the blank row), rows 0–2 set it and
                ' row 3 does not.
                If intMRow < mrsMEISAI.MaxMRows - 2 Then
                    mblnNextMRow = True
                End If


        End Select

        '表示
        sub表示MeisaiArray(intMRow)
        ' This point is reached for every column, including keys that match no case. Before it,
        ' the new-price and new-class cells are refreshed from the array, so they show the stored
        ' value after any conversion.
        Return True

    End Function


    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     JANコードチェック及び関連項目の値セット
    ''' </summary>
    ''' <param name="intMRow">
    '''     現在フォーカスのあるマルチロウインデックス</param>
    ''' <returns>
    '''     エラーメッセージ　"":OK 未入力項目チェックなし</returns>
    '''--------------------------------------------------------------------------------
    Private Function fncCell_JAN(ByVal intMRow As Integer) As String

        ' Result of the department lookup, used only when the product's sales tax class is 9.
        Dim blnSuccess As Boolean        '取得結果

        Dim strMessegeBuf As String : strMessegeBuf = ""
        ' Name lookup object bound to the shared connection. It is reused for both the color
        ' lookup and the size lookup.
        Dim objSNAME As New clsSNAME.mclsSNAME

        With objSNAME
            .mcnnMate = gobjCommDB.mcnnMate
            .mobjcommDB = gobjCommDB
        End With

        '商品名称M取得
        ReDim gobjSYOHN.mudtSYOHN(0)

        ' The product lookup key is company, store and code. The code is read from the active
        ' cell, so this function must run while the JAN cell is current.
        With gobjSYOHN.mudtSYOHN(0)
            .mintKAISYA = gintIni会社
            .mintTENPO = fncCheck_CInt(txtTenpo.Text)
            .mlngCD = CLng(mrsMEISAI.ActiveCell.Text)
        End With

        ' A failed lookup and a product with a delete date both return the same not-registered
        ' message. In either case nothing in the grid or the arrays is changed.
        If gobjSYOHN.fnc商品_get() = False Then
            ''未登録だったのか通信エラーだったのか？
            Return gstrMsg商品未登録
        ElseIf gobjSYOHN.mudtSYOHN(0).mintDELDATE > 0 Then
            ''削除区分がONの場合
            '=>削除扱いの為、未登録商品と同じ結果
            Return gstrMsg商品未登録

        Else
            ' Display columns are filled straight from the product master. The arrays are filled
            ' only at the end, by subSet_MeisaiArray.
            With mrsMEISAI
                '商品名称
                .Item(intMRow, "JAN_NM").Value = gobjSYOHN.mudtSYOHN(0).mstrNM

                '品番
                .Item(intMRow, "HINBAN").Value = gobjSYOHN.mudtSYOHN(0).mstrHINBAN

                'メーカー名称
                .Item(intMRow, "MAKERNM").Value = FncMAKER_GET(gobjSYOHN.mudtSYOHN(0).mintMAKER)

                'クラス
                .Item(intMRow, "CLASS").Value = gobjSYOHN.mudtSYOHN(0).mintCLASS
                'カラー
                .Item(intMRow, "COLORNM").Value = ""
                ' A color number of 0 leaves the color name blank. Otherwise the name is looked up
                ' under main category 8, which is the category this form uses for colors.
                If gobjSYOHN.mudtSYOHN(0).mintCOLONO <> 0 Then
                    With objSNAME
                        .mudtSNAME(0).mintKAISYA = gintIni会社
                        .mudtSNAME(0).mintMAIN = 8
                        .mudtSNAME(0).mlngSUB = gobjSYOHN.mudtSYOHN(0).mintCOLONO
                        If .fncその他名_get() = True Then
                            mrsMEISAI.Item(intMRow, "COLORNM").Value = objSNAME.mudtSNAME(0).mstrNM
                        End If
                    End With
                End If
                'サイズ
                .Item(intMRow, "SIZENM").Value = ""
                If gobjSYOHN.mudtSYOHN(0).mintSIZENO <> 0 Then
                    With objSNAME
                        .mudtSNAME(0).mintKAISYA = gintIni会社
                        .mudtSNAME(0).mintMAIN = 6
                        .mudtSNAME(0).mlngSUB = gobjSYOHN.mudtSYOHN(0).mintSIZENO
                        If .fncその他名_get() = True Then
                            ' The size column shows the name followed by "_" and the size number,
                            ' so name "M" with size 3 is shown as "M_3". The grid redraw in
                            ' sub表示MrsGrid shows the name alone.
                            mrsMEISAI.Item(intMRow, "SIZENM").Value = objSNAME.mudtSNAME(0).mstrNM & "_" & gobjSYOHN.mudtSYOHN(0).mintSIZENO
                        End If
                    End With
                End If

                '定価
                .Item(intMRow, "TEIKA").Value = gobjSYOHN.mudtSYOHN(0).mdecTEIKA

                '' 2014/05/16 ↑ 23341 追加
                If gobjSYOHN.mudtSYOHN(0).mintURITAX = 9 Then
                    '消費税区分が9の場合には部門マスタから税区分（内税等）取得
                    ReDim gobjBumon.mudtBUMON(0)
                    ' Sales tax class 9 is replaced by the department's tax class before the row
                    ' is stored. That stored class decides how tax-included prices are computed in
                    ' subCell_DKIN and fncCell_UKIN.
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
                    blnSuccess = gobjBumon.fnc部門_get()
                    If blnSuccess = True Then
                        gobjSYOHN.mudtSYOHN(0).mintURITAX = gobjBumon.mudtBUMON(0).mintURITAX
                    Else
                        ' On this return the display cells set above keep their new values, but
                        ' subSet_MeisaiArray is not called, so the arrays keep the row's earlier
                        ' data.
                        Return gstrMsg部門未登録
                    End If
                End If
                '旧・定価
                .Item(intMRow, "DKIN").Value = gobjSYOHN.mudtSYOHN(0).mdecDKIN

                '旧・売価
                .Item(intMRow, "UKIN").Value = gobjSYOHN.mudtSYOHN(0).mdecUKIN

                'データ格納
                subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))

            End With

            ' An empty string tells fncCheckSet_MrsValue that the row was filled and stored.
            Return ""

        End If

    End Function


    '''-----------------------------------------------------------------------
    ''' <summary>
    '''     新・定価の値設定 </summary>
    ''' <param name="intMRow">
    '''     現在フォーカスのあるマルチロウインデックス</param>
    '''-----------------------------------------------------------------------
    Private Sub subCell_DKIN(ByVal intMRow As Integer, ByVal decDKIN_N As Decimal)

        Dim intBumon As Integer
        Dim intSTRDATE As Integer

        ' The department and tax class come from gudtEtc, so subSet_EtcArray or sub表示_1伝票 must
        ' have filled this slot first.
        intBumon = gudtEtc(intMRow + 1).intBumon
        ' The start date entered in the header is passed to the tax calculation together with the
        ' department.
        intSTRDATE = fncCheck_CInt(txtSDate.Text)

        '新価格（定価）
        With gudtMeisai(intMRow + 1)

            ' An unchanged value returns early, so the tax-included amount is recomputed only when
            ' the cost actually changes.
            If .decDKIN = decDKIN_N Then
                '値変更なし
                Exit Sub
            Else
                '定価
                .decDKIN = decDKIN_N

                '定価(税込)
                ''20141020 Upd 消費税伝票区分が2の場合に税込み額を計算しない (標準税率で計算すると税込み額が変わる為)
                If gudtEtc(intMRow + 1).intTax = 2 Then
                    ' Tax class 2 stores the entered amount unchanged as the tax-included amount.
                    .decDKINS = decDKIN_N
                Else
                    ' For every other tax class, the tax-included amount is computed from the new
                    ' amount using the rounding mode, the department and the start date.
                    .decDKINS = fncGet税込額(.decDKIN, gint端数処理, intBumon, intSTRDATE)
                End If
            End If
        End With

    End Sub

    '2009/09/01 Modify Start １％，３％，５％計算対応------------>
    '''-----------------------------------------------------------------------
    ''' <summary>
    '''     新・売価の値設定 </summary>
    ''' <param name="intMRow">
    '''     現在フォーカスのあるマルチロウインデックス</param>
    ''' <param name="decUKIN_N">
    '''     新・売価値</param>
    '''-----------------------------------------------------------------------
    Private Function fncCell_UKIN(ByVal intMRow As Integer, ByVal decUKIN_N As Decimal) As Boolean

        Dim intBumon As Integer
        Dim intSTRDATE As Integer

        ' The department and start date feed the tax calculation in the same way as in
        ' subCell_DKIN.
        intBumon = gudtEtc(intMRow + 1).intBumon
        intSTRDATE = fncCheck_CInt(txtSDate.Text)

        ' The error flag is cleared before the calculation, so a flag left set by an earlier row
        ' cannot fail this one.
        gblnErrTax = False

        '新価格（売価）
        With gudtMeisai(intMRow + 1)
            ' New selling prices start at 0 (see subSet_MeisaiArray). Entering 0 on a fresh row is
            ' therefore treated as no change and returns True without calculating.
            If .decUKIN = decUKIN_N Then
                '値変更なし
                Return True
            Else

                '売価
                .decUKIN = decUKIN_N

                '売価(税込)
                ''20141020 Upd 消費税伝票区分が2の場合に税込み額を計算しない (標準税率で計算すると税込み額が変わる為)
                If gudtEtc(intMRow + 1).intTax = 2 Then
                    ' Tax class 2 copies the entered amount, as in subCell_DKIN. The error flag
                    ' stays False on this path.
                    .decUKINS = decUKIN_N
                Else
                    .decUKINS = fncGet税込額(.decUKIN, gint端数処理, intBumon, intSTRDATE)
                End If

                ' The flag is checked after the tax calculation; a True value rejects the edit,
                ' and the new price stays stored in the array.
                If gblnErrTax = True Then Return False
                Return True

            End If
        End With

    End Function

    '2009/09/01 Modify End <----------------------------------------------

#End Region

#Region "ローカル関数"


    '''--------------------------------------
    ''' <summary>
    '''     表示データをデータ配列へ格納</summary>
    ''' <param name="intMRow">
    '''     マルチロウインデックス</param>
    ''' <param name="udtSYOHN">
    '''     商品マスタから格納された構造体</param>
    '''--------------------------------------
    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, _
                                    ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)

        '消費税伝票区分
        '（売上区分：１伝票全部同じ）
        ' 部門(税率の取得用)と再表示・取消用の商品情報も合わせて格納
        Call subSet_EtcArray(intMRow + 1, udtSYOHN)

        ' The new cost starts equal to the master cost; the new selling price is left unset, as on
        ' F7. The BEFOR_ fields keep the master values as they were when the code was entered.
        With gudtMeisai(intMRow + 1)

            'JANコード
            .lngJAN = udtSYOHN.mlngCD
            'SRTDATE
            .intSTRDATE = fncCheck_CInt(txtSDate.Text)   '開始日
            'DKINS
            .decDKINS = udtSYOHN.mdecDKINS
            'DKIN
            .decDKIN = udtSYOHN.mdecDKIN
            ' A new selling price of 0 means "not entered yet". fncCell_UKIN compares new input
            ' against this value.
            .decUKIN = 0 '登録時は未設定
            .decUKINS = 0 '登録時は未設定
            'CLASS
            .intCLASS = udtSYOHN.mintCLASS
            'BEFOR_DKINS
            .decBEFOR_DKINS = udtSYOHN.mdecDKINS
            'BEFOR_DKIN
            .decBEFOR_DKIN = udtSYOHN.mdecDKIN
            'BEFOR_UKINS
            .decBEFOR_UKINS = udtSYOHN.mdecUKINS
            'BEFOR_UKIN
            .decBEFOR_UKIN = udtSYOHN.mdecUKIN
            'BEFOR_TEIKA
            .decBEFOR_TEIKA = udtSYOHN.mdecTEIKA

        End With

    End Sub

    '''--------------------------------------
    ''' <summary>
    '''     商品マスタの情報を商品関連配列へ格納</summary>
    ''' <param name="intI">
    '''     配列インデックス (マルチロウインデックス + 1)</param>
    ''' <param name="udtSYOHN">
    '''     商品マスタから格納された構造体</param>
    '''--------------------------------------
    Private Sub subSet_EtcArray(ByVal intI As Integer, _
                                ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)

        ' gudtEtc keeps the product master snapshot for each row. intBumon and intTax drive the
        ' tax-included calculations, and the *_SYOHN prices are what sub表示MrsGrid shows and copies
        ' back when a row's start date is later than today.
        With gudtEtc(intI)
            .strJAN_NM = udtSYOHN.mstrNM
            .intBumon = udtSYOHN.mintBUMON
            .intTax = udtSYOHN.mintURITAX
            .intMaker = udtSYOHN.mintMAKER
            .strHinban = udtSYOHN.mstrHINBAN
            .intColor = udtSYOHN.mintCOLONO
            .intSize = udtSYOHN.mintSIZENO
            .intClass = udtSYOHN.mintCLASS
            .decDKIN_SYOHN = udtSYOHN.mdecDKIN
            .decUKIN_SYOHN = udtSYOHN.mdecUKIN
            .decDKINS_SYOHN = udtSYOHN.mdecDKINS
            .decUKINS_SYOHN = udtSYOHN.mdecUKINS
            .decTEIKA_SYOHN = udtSYOHN.mdecTEIKA
        End With

    End Sub


    '''--------------------------------------
    ''' <summary>
    '''     データ配列からデータを取り出し画面表示</summary>
    ''' <param name="intMRow">
    '''     マルチロウインデックス</param>
    '''--------------------------------------
    Private Sub sub表示MeisaiArray(ByVal intMRow As Integer)

        Dim intI As Integer

        ' Array slot for the given grid row.
        intI = intMRow + 1

        With gudtMeisai(intI)
            'NEW_DKIN   新定価
            mrsMEISAI.Item(intMRow, "NEW_DKIN").Value = .decDKIN
            'NEW_UKIN   新売価
            mrsMEISAI.Item(intMRow, "NEW_UKIN").Value = .decUKIN

            ' Only the three editable "new" columns are rewritten here. The master-derived columns
            ' are left as they are.
            mrsMEISAI.Item(intMRow, "NEW_CLASS").Value = .intCLASS
        End With


    End Sub

    '''--------------------------------------
    ''' <summary>
    '''     配列からデータ取得してマルチロウへセット</summary>
    ''' <param name="intReadMax">
    '''     配列0から取得データ件数</param>
    '''--------------------------------------
    Private Sub sub表示MrsGrid(ByVal intReadMax As Integer, Optional ByVal intStart As Integer = 1)

        ' Zero-based grid row that receives array slot intRow.
        Dim intRowWork As Integer
        Dim intRow As Integer

        ' Color number of the previous row. It is used to show a color name only when the color
        ' changes.
        Dim intColor As Integer

        intRowWork = 0
        intRow = 0

        'マルチロウMax=取得件数
        '（KEYDOWN時自行追加する為プラス１）
        mrsMEISAI.MaxMRows = intReadMax + 1

        '名称等

        Dim strJAN_NM As String
        ' One name lookup object on the shared connection, reused for every row's color and size.
        Dim objSNAME As New clsSNAME.mclsSNAME

        ' Despite its name, strJAN_NM holds the previous row's part number, used for grouping.
        strJAN_NM = ""
        intColor = 0

        With objSNAME
            .mcnnMate = gobjCommDB.mcnnMate
            .mobjcommDB = gobjCommDB
        End With

        ' Array slots intStart..intReadMax are drawn into grid rows intStart - 1..intReadMax - 1.
        ' Grid rows before intStart are not touched.
        For intRow = intStart To intReadMax
            'JANコード
            intRowWork = intRow - 1

            With gudtMeisai(intRow)
                'jan
                mrsMEISAI.Item(intRowWork, "JAN").Value = .lngJAN
                'JAN_NM
                mrsMEISAI.Item(intRowWork, "JAN_NM").Value = gudtEtc(intRow).strJAN_NM
                ' The part number is shown only on the first of consecutive rows that share it.
                ' For example, rows with A, A, B show "A", "", "B". A new group also resets
                ' intColor, so its first row shows its color name again.
                If strJAN_NM <> gudtEtc(intRow).strHinban Then
                    mrsMEISAI.Item(intRowWork, "HINBAN").Value = gudtEtc(intRow).strHinban
                    strJAN_NM = gudtEtc(intRow).strHinban
                    intColor = 0
                Else
                    mrsMEISAI.Item(intRowWork, "HINBAN").Value = ""
                End If
                'MAKERNM
                mrsMEISAI.Item(intRowWork, "MAKERNM").Value = FncMAKER_GET(gudtEtc(intRow).intMaker)
                'CLASS
                mrsMEISAI.Item(intRowWork, "CLASS").Value = gudtEtc(intRow).intClass
                'COLORNM
                mrsMEISAI.Item(intRowWork, "COLORNM").Value = ""

                ' Within a part number group, the color name is shown only when the color number
                ' differs from the previous row. The previous color is updated even when the new
                ' color is 0.
                If intColor <> gudtEtc(intRow).intColor Then
                    If gudtEtc(intRow).intColor <> 0 Then
                        With objSNAME
                            .mudtSNAME(0).mintKAISYA = gintIni会社
                            .mudtSNAME(0).mintMAIN = 8
                            .mudtSNAME(0).mlngSUB = gudtEtc(intRow).intColor
                            If .fncその他名_get() = True Then
                                mrsMEISAI.Item(intRowWork, "COLORNM").Value = objSNAME.mudtSNAME(0).mstrNM
                            End If
                        End With
                    End If
                    intColor = gudtEtc(intRow).intColor
                End If
                'SIZENM
                mrsMEISAI.Item(intRowWork, "SIZENM").Value = ""
                ' The size name is looked up for every row with a nonzero size. No suffix is added
                ' here, unlike in fncCell_JAN.
                If gudtEtc(intRow).intSize <> 0 Then
                    With objSNAME
                        .mudtSNAME(0).mintKAISYA = gintIni会社
                        .mudtSNAME(0).mintMAIN = 6
                        .mudtSNAME(0).mlngSUB = gudtEtc(intRow).intSize
                        If .fncその他名_get() = True Then
                            mrsMEISAI.Item(intRowWork, "SIZENM").Value = objSNAME.mudtSNAME(0).mstrNM
                        End If
                    End With
                End If
                'TEIKA
                If gudtMeisai(intRow).intSTRDATE <= CInt(Now.ToString("yyyyMMdd")) Then
                    ' The start date (an integer in yyyyMMdd form) is compared with today in the
                    ' same form. If the start date is today or earlier, the list price saved with
                    ' the slip is shown. If it is later, the current master list price is shown
                    ' and also saved as the row's before value.
                    mrsMEISAI.Item(intRowWork, "TEIKA").Value = gudtMeisai(intRow).decBEFOR_TEIKA
                Else
                    mrsMEISAI.Item(intRowWork, "TEIKA").Value = gudtEtc(intRow).decTEIKA_SYOHN
                    gudtMeisai(intRow).decBEFOR_TEIKA = gudtEtc(intRow).decTEIKA_SYOHN
                End If

                'DKIN
                'UKIN
                Debug.WriteLine(gudtMeisai(intRow).intSTRDATE.ToString)
                ' The old cost and old selling price follow the same rule. Rows that start today
                ' or earlier show the saved before values, and rows that start later show the
                ' current master prices.
                If gudtMeisai(intRow).intSTRDATE <= CInt(Now.ToString("yyyyMMdd")) Then
                    mrsMEISAI.Item(intRowWork, "DKIN").Value = gudtMeisai(intRow).decBEFOR_DKIN
                    mrsMEISAI.Item(intRowWork, "UKIN").Value = gudtMeisai(intRow).decBEFOR_UKIN
                    mrsMEISAI.Item(intRowWork, "TEIKA").Value = gudtMeisai(intRow).decBEFOR_TEIKA
                Else
                    mrsMEISAI.Item(intRowWork, "DKIN").Value = gudtEtc(intRow).decDKIN_SYOHN
                    mrsMEISAI.Item(intRowWork, "UKIN").Value = gudtEtc(intRow).decUKIN_SYOHN
                    ' For a row that starts later than today, all four before prices are refreshed
                    ' from the current master, so the stored before values match what is shown.
                    gudtMeisai(intRow).decBEFOR_DKIN = gudtEtc(intRow).decDKIN_SYOHN
                    gudtMeisai(intRow).decBEFOR_DKINS = gudtEtc(intRow).decDKINS_SYOHN
                    gudtMeisai(intRow).decBEFOR_UKIN = gudtEtc(intRow).decUKIN_SYOHN
                    gudtMeisai(intRow).decBEFOR_UKINS = gudtEtc(intRow).decUKINS_SYOHN

                End If
                'NEW_DKIN
                mrsMEISAI.Item(intRowWork, "NEW_DKIN").Value = gudtMeisai(intRow).decDKIN
                'NEW_UKIN
                mrsMEISAI.Item(intRowWork, "NEW_UKIN").Value = gudtMeisai(intRow).decUKIN
                'NEW_CLASS
                mrsMEISAI.Item(intRowWork, "NEW_CLASS").Value = gudtMeisai(intRow).intCLASS
                'chkDelete
                mrsMEISAI.Item(intRowWork, "chkDelete").Value = gudtMeisai(intRow).intchkDelete <> enmRowDelete.none

            End With

        Next

        ' The last row is always the blank entry row that fncCheckSet_MrsValue turns into a data
        ' row.
        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0).Caption = "*"

    End Sub

    ''' <summary>
    '''     同一データの重複チェック</summary>
    ''' <param name="intCheckMRow">
    '''     チェックを開始するマルチロウインデックス</param>
    ''' <returns>
    '''     Integer -1 : 重複なし
    '''             -1以外 : 重複ありで同値のマルチロウインデックス</returns>
    ''' <remarks>
    ''' <para>
    '''     [Argument値=-1]の場合は全レコードのデータチェックを行う。</para></remarks>
    Private Function fncCheck_RedundantJan(ByVal intCheckMRow As Integer) As Integer

        ' Outer loop index over the rows being checked.
        Dim intBaseRow As Integer
        Dim intSearchRow As Integer
        Dim intSearchMax As Integer

        Dim strMsg As String : strMsg = ""

        Dim lngCheckJAN As Long

        ' By default, only the given row is compared against every other row.
        intBaseRow = intCheckMRow
        intSearchMax = intCheckMRow

        ' A negative argument checks every grid row against every other row.
        If intCheckMRow < 0 Then
            '全行チェック
            intBaseRow = 0
            intSearchMax = mrsMEISAI.MaxMRows - 1
        End If

        For intBaseRow = intBaseRow To intSearchMax

            '基準行の値を保持
            lngCheckJAN = CLng(mrsMEISAI.Item(intBaseRow, "JAN").Value)

            ' Every grid row is searched, including the trailing blank row.
            For intSearchRow = 0 To mrsMEISAI.MaxMRows - 1

                If intBaseRow = intSearchRow Then
                    '同行のためチェックしない
                Else
                    ' The first match stops the search. The message uses 1-based row numbers, and
                    ' the return value is the zero-based matching row. For example, base row 1
                    ' matching row 3 gives "2行目と 4行目…" and returns 3.
                    If lngCheckJAN = CLng(mrsMEISAI.Item(intSearchRow, "JAN").Value) Then
                        '検索値と一致する場合、メッセージ通知及び関数終了
                        '（一致した行数を返す）
                        ''2016/06/28 Modify Start 旧コードが○％○○○に変更対応--------------->
                        strMsg = String.Format("{0}行目と {1}行目の" & mXml画面定義.XmlSYOHN & "コードが同じです", intBaseRow + 1, intSearchRow + 1)
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ''2016/06/28 Modify End <------------------------------------------------
                        Return intSearchRow
                    End If
                End If

            Next

        Next

        ' -1 means no duplicate was found.
        Return -1

    End Function


    '''--------------------------------------
    ''' <summary>
    '''     マルチロウデータ→データ配列へ格納
    '''     （開始日の保持用）</summary>
    '''--------------------------------------
    Private Sub subSet_HeddaData()

        Dim intRow As Integer
        Dim intRowWork As Integer

        intRow = 0
        intRowWork = 0

        ' The header start date is written into slots 1..MaxMRows, one per grid row including the
        ' blank row. Both arrays must therefore have at least MaxMRows + 1 slots.
        For intRow = 0 To mrsMEISAI.MaxMRows - 1
            'データ格納インデックス
            intRowWork = intRow + 1

            With gudtMeisai(intRowWork)

                '開始日
                .intSTRDATE = fncCheck_CInt(txtSDate.Text)

            End With

        Next

    End Sub


    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     白黒反転を防ぐ為にMouseDown,MouseMoveイベントで制御</summary>
    ''' <param name="sender">
    '''     イベントの発生元</param>
    ''' <param name="e">
    '''     イベントのデータ</param>
    ''' <remarks>
    '''     1)e.X, Y:  フォーカス セットしたい場所。
    '''     2)マウスクリックの移動前と移動後のマルチロウ=同一なら"白黒反転を防ぐ"
    '''       移動後と移動前の座標を保持する"SET"が"Move Event"より先に呼ばれるため
    '''       同一の座標ならばMove Eventを禁止する　＝判定方法</remarks>
    '''--------------------------------------------------------------------------------
    Private Sub mrsMEISAI_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mrsMEISAI.MouseDown

        ' Only the horizontal mouse position is recorded here. The vertical position and the row
        ' comparison described above are not handled in this handler.
        mintMouseX = e.X

    End Sub

#End Region

#Region "伝票登録処理"


    '''--------------------------------------
    ''' <summary>
    '''     即時適用（予約売価適用・売価差額在庫データ作成）</summary>
    ''' <param name="intTenpo">
    '''     予約売価適用したい店舗群</param>
    ''' <returns>
    '''     True:正常 False:異常</returns>
    '''--------------------------------------
    Private Function fncExec_即時適用(ByVal intTenpo() As Integer) As Boolean

        ' 予約売価適用処理
        If fncExec_予約売価適用(intTenpo) = False Then Return False

        ' 売価差額在庫データ作成処理
        If fncExec_売価差額在庫データ作成(intTenpo) = False Then Return False

        ' The price application runs first, and the price-difference stock job runs only if it
        ' returned True.
        Return True

    End Function

    '''--------------------------------------
    ''' <summary>
    '''     予約売価適用</summary>
    ''' <param name="intTenpo">
    '''     予約売価適用したい店舗群</param>
    ''' <returns>
    '''     True:正常 False:異常</returns>
    Private Function fncExec_予約売価適用(ByVal intTenpo() As Integer) As Boolean

        ' Nothing in this function sets the result to False.
        Dim blnRet As Boolean : blnRet = True 'ファンクション戻り値

        Dim strTenpo As String : strTenpo = ""
        Dim intI As Integer
        Dim pcssData As Process

        ' The store codes are joined with "-", so {1, 5, 12} becomes "1-5-12". An empty array
        ' gives an empty string, because GetUpperBound(0) is then -1.
        For intI = 0 To intTenpo.GetUpperBound(0)
            strTenpo &= intTenpo(intI).ToString & "-"
        Next
        ' Removes the separator left after the last store.
        strTenpo = strTenpo.TrimEnd("-"c)


        '予約売価適用（フォームロードイベント時にフォームオブジェクトを作成）
        With gobj予約売価適用
            'Processクラスを使用して、プログラムを起動する
            pcssData = New System.Diagnostics.Process

            'コマンドラインを指定しない場合は、"False"とする
            pcssData.StartInfo.UseShellExecute = False
            'コマンドラインの設定
            ''20150224 ADD Sta
            pcssData.StartInfo.Arguments = Me.txtSDate.Text.Replace("/", "") & "," & strTenpo & "," & CInt(Me.txtTOKUBAI.Text) & "," & CInt(Me.txtTOKUBAI.Text)
            ''20150224 ADD End
            'ワーキングディレクトリを指定する
            pcssData.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
            'アプリケーション実行
            ''20150224 Upd Sta
            pcssData.StartInfo.FileName = "MH0529.EXE"
            ''20150224 Upd End
            'コマンドウィンドウを表示する
            pcssData.StartInfo.CreateNoWindow = False
            ''2019.08.22 メモリ解放漏れ修正 MOD BEGIN-------------
            pcssData.Start()

            ' The form's thread is blocked until the child process exits. The child's exit code is
            ' not read, so the result does not depend on it.
            Call pcssData.WaitForExit() '最後まで実行する場合の待ち
            ' The process object is released once the child has finished.
            pcssData.Close()
            pcssData.Dispose()
        End With

        ''2019.08.22 メモリ解放漏れ修正 MOD END-------------
        gobj予約売価適用 = Nothing
        ' Returns the result set at the start of the function, which nothing above changes.
        Return blnRet

    End Function


    '''--------------------------------------
    ''' <summary>
    '''     売価差額在庫データ作成</summary>
    ''' <param name="intTenpo">
    '''     予約売価適用したい店舗群</param>
    ''' <returns>
    '''     True:正常 False:異常</returns>
    '''--------------------------------------
    Private Function fncExec_売価差額在庫データ作成(ByVal intTenpo() As Integer) As Boolean

        ' Nothing in this function sets the result to False.
        Dim blnRet As Boolean : blnRet = True    'Functionリターン値

        Dim strTenpo As String : strTenpo = ""
        Dim intI As Integer
        Dim pcssData As Process

        ' The store list is built the same way as in fncExec_予約売価適用.
        For intI = 0 To intTenpo.GetUpperBound(0)
            strTenpo &= intTenpo(intI).ToString & "-"
        Next
        ' Removes the separator left after the last store.
        strTenpo = strTenpo.TrimEnd("-"c)


        '売価差額在庫データ作成（フォームロードイベント時にフォームオブジェクトを作成）
        With gobj売価差額在庫

            'Processクラスを使用して、プログラムを起動する
            pcssData = New System.Diagnostics.Process

            'コマンドラインを指定しない場合は、"False"とする
            pcssData.StartInfo.UseShellExecute = False

            'コマンドラインの設定
            pcssData.StartInfo.Arguments = Me.txtSDate.Text.Replace("/", "") & "," & strTenpo & ",0,99999"

            'ワーキングディレクトリを指定する
            pcssData.StartInfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory

            ' This job receives the start date, the store list and the fixed range 0 to 99999,
            ' instead of the slip code that the first job receives twice.
            pcssData.StartInfo.FileName = "MT0556.EXE"


            'コマンドウィンドウを表示する
            pcssData.StartInfo.CreateNoWindow = False

            ''2019.08.22 メモリ解放漏れ修正 MOD BEGIN-------------
            pcssData.Start()

            ' This waits for the child to exit in the same way as the first job, so the two jobs
            ' never run at the same time.
            Call pcssData.WaitForExit() '最後まで実行する場合の待ち

            ' The process object is released once the child has finished.
            pcssData.Close()
            pcssData.Dispose()
        End With

        ''2019.08.22 メモリ解放漏れ修正 MOD END-------------
        gobj売価差額在庫 = Nothing

        ' Returns the result set at the start of the function, which nothing above changes.
        Return blnRet

    End Function

#End Region

#Region "データ表示処理"

    '''-----------------------------------------------------------------------
    ''' <summary>
    '''     初期表示（前画面より引き継がれる１伝票を表示する
    '''     （１：履歴より、２：新規伝票確定後（受け渡し）
    ''' </summary>
    ''' <param name="intReadMax">
    '''     配列0からの取得レコード数を返す変数</param>
    ''' <returns>
    '''     Boolean</returns>
    '''-----------------------------------------------------------------------
    Private Function fncGet_1伝票(ByRef intReadMax As Integer) As Boolean

        ' The result is the slip loader's own success flag.
        Dim blnRet As Boolean : blnRet = False

        With gobjBAIHN
            ' The slip key is company, store and the slip code typed into txtTOKUBAI.
            .mintKaisya = gintIni会社
            .mintTenpo = fncCheck_CInt(txtTenpo.Text)

            .mintCd = fncCheck_CInt(txtTOKUBAI.Text)

        End With

        ' The loaded line count is returned through intReadMax as well. sub表示_1伝票 reads the same
        ' count directly from gobjBAIHN.
        blnRet = gobjBAIHN.FncData_Get()
        intReadMax = gobjBAIHN.mintM_Raed_Max

        Return blnRet

    End Function


    '''--------------------------------------
    ''' <summary>
    '''     変動費変更専用
    '''     明細１伝票分の表示処理</summary>
    '''--------------------------------------
    Private Sub sub表示_1伝票()

        '◎初期表示データのセット 

        'Local変数定義
        Dim blnRet As Boolean           '取得結果
        ' Array slot index, running from 1 because slot 0 is unused.
        Dim intRow As Integer

        Dim strMsg As String : strMsg = ""

        'マルチロウMax
        gintReadMax = gobjBAIHN.mintM_Raed_Max

        '２次元配列（保持用）に格納
        ReDim gudtMeisai(gintReadMax + 20)

        ' Both arrays are recreated with 20 spare slots beyond the slip's lines, so editing can
        ' add rows before fncCheckSet_MrsValue has to grow them.
        ReDim gudtEtc(gintReadMax + 20)

        '１伝票分コピー
        gobjBAIHN.mudtM.CopyTo(gudtMeisai, 0)

        '商品名称＋１部門情報取得
        ReDim gobjSYOHN.mudtSYOHN(0)
        ' One lookup record each for product and department, reused for every line.
        ReDim gobjBumon.mudtBUMON(0)

        ' Slip lines are read from slot 1 upward, matching the grid row + 1 mapping used
        ' elsewhere.
        For intRow = 1 To gintReadMax

            '伝票基本情報：商品検索Class取得
            With gobjSYOHN.mudtSYOHN(0)
                .mintKAISYA = gobjBAIHN.mintKaisya
                .mintTENPO = gobjBAIHN.mintTenpo
                .mlngCD = gobjBAIHN.mudtM(intRow).lngJAN
            End With

            ''2020/05/13 Ⅰ.7.消費税増税対応そのⅡ) Mod Start -------------------------------------->
            blnRet = gobjSYOHN.fnc商品_get()
            ' A line counts as found only if the lookup succeeds and the product has no delete
            ' date.
            If blnRet And gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
                ''2020/05/13 Ⅰ.7.消費税増税対応そのⅡ) Mod End <--------------------------------------

                '＜消費税増税対応 20140512 ADD START＞
                If gobjSYOHN.mudtSYOHN(0).mintURITAX = 9 Then
                    '消費税区分が9の場合には部門マスタから税区分（内税等）取得
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
                    ' As in fncCell_JAN, tax class 9 is resolved through the department. If the
                    ' department lookup fails, the row keeps class 9 and processing continues with
                    ' the next line.
                    blnRet = gobjBumon.fnc部門_get()
                    If blnRet = True Then
                        gobjSYOHN.mudtSYOHN(0).mintURITAX = gobjBumon.mudtBUMON(0).mintURITAX
                    Else
                        strMsg = gstrMsg部門未登録
                    End If
                End If
                '＜消費税増税対応 20140512 ADD END＞

                With gudtEtc(intRow)
                    '部門コード
                    .intBumon = gobjSYOHN.mudtSYOHN(0).mintBUMON
                    '商品名称
                    .strJAN_NM = gobjSYOHN.mudtSYOHN(0).mstrNM
                    'TAX(消費税区分)
                    .intTax = gobjSYOHN.mudtSYOHN(0).mintURITAX
                    'Maker
                    .intMaker = gobjSYOHN.mudtSYOHN(0).mintMAKER
                    'Hinban
                    .strHinban = gobjSYOHN.mudtSYOHN(0).mstrHINBAN
                    'Color
                    .intColor = gobjSYOHN.mudtSYOHN(0).mintCOLONO
                    'Size
                    .intSize = gobjSYOHN.mudtSYOHN(0).mintSIZENO
                    'Class
                    .intClass = gobjSYOHN.mudtSYOHN(0).mintCLASS

                    'DKIN_SYOHN      新・定価（取消用）
                    .decDKIN_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
                    'UKIN_SYOHN      新・売価（取消用）
                    .decUKIN_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
                    'DKINS_SYOHN    新・定価（取消用）【税込】
                    .decDKINS_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecDKINS
                    'UKINS_SYOHN    新・売価（取消用）【税込】
                    .decUKINS_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecUKINS
                    'TEIKA_SYOHN    定価（取消用）
                    .decTEIKA_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecTEIKA
                End With

            Else
                ' An unknown or deleted product gets the not-registered message as its name. Its
                ' other gudtEtc fields stay at the defaults from the ReDim above.
                gudtEtc(intRow).strJAN_NM = gstrMsg商品未登録
                strMsg = gstrMsg商品未登録
            End If
        Next

        With Me
            ' Store and slip selectors are locked once a slip is shown. These header values are
            ' the keys used by fncCell_JAN and by the apply jobs.
            .txtTenpo.Enabled = False
            .cboTenpo.Enabled = False
            .txtTOKUBAI.Enabled = False
            .cboTOKUBAI.Enabled = False
        End With

        'マルチロウグリッド表示
        '（取得件数,開始インデックス）
        sub表示MrsGrid(gobjBAIHN.mintM_Raed_Max, 1)

        '処理区分Fkey
        sub処理区分Fkey設定(genmMode)

        'マルチロウへフォーカス


        mrsMEISAI.Focus()
        ' Focus moves to the first cell and then the first row, so editing starts at the top of
        ' the slip.
        Call mrsMEISAI.KeyAction(MKeyAction.FirstCell)
        Call mrsMEISAI.KeyAction(MKeyAction.FirstMRow)

    End Sub

#End Region

#End Region


End Class
