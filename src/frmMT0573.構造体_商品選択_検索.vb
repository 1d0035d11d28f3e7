' Fills the form's product-detail arrays from the results of a product search, and runs the master
' lookup dialogs for the form's entry fields. When search results are appended, each candidate is
' checked against the mrsMEISAI grid through fncCheck_SameJan before it is written into the shared
' gudtMeisai and gudtEtc arrays. Appending also adjusts gintReadMax and stamps each new row with
' the start date in txtSDate, which fncGetDsp_TOKUBAI fills from the reserved price change name
' record. The master dialog gFrmMs_Get is configured through its input fields, shown modally, and
' read back through its output fields, with mblnChk_Cancel held True while it is open. The two
' structures hold startup settings and screen captions as strings.
Partial Public Class frmMT0573
    Inherits System.Windows.Forms.Form

    '＜Handy起動パラメータ構造体＞
    Structure HandyIni
        Dim XmlMyPrinter As String         'プリンタ種類

        Dim XmlPort As String              'RS-232C ポート
        Dim XmlBaudRate As String          'RS-232C 通信速度
        Dim XmlModem As String             'RS-232C モデム常時ON

        ''' <summary>
        ''' Digit counts are stored as strings like every other field here, so callers must convert
        ''' them before using them as numbers.
        ''' </summary>
        Dim Xml桁数_区分 As String         '区分コード桁数
        Dim Xml桁数_店番 As String         '店番桁数
        Dim Xml桁数_号機 As String         '号機コード桁数
        Dim Xml桁数_汎用 As String         '汎用コード桁数
        Dim Xml桁数_JAN As String          'JANコード桁数
        Dim Xml桁数_数量 As String         '数量桁数
        Dim Xml桁数_日付 As String         '日付桁数
        Dim Xml桁数_時刻 As String         '時刻桁数
        Dim Xml桁数_担当 As String         '担当者コード桁数
        Dim Xml桁数_仕入先 As String       '仕入先コード桁数

    End Structure

    '＜XML定義用構造体＞
    Structure XmlData
        ''' <summary>
        ''' XmlBUMON, XmlSYOHN and XmlTENPO supply the caption words that this class builds into
        ''' messages and dialog condition labels.
        ''' </summary>
        Dim Xml名称 As String
        Dim XmlTitle As String
        Dim XmlMyPrinter As String
        Dim Xml店舗 As String
        Dim Xml予約番号 As String
        Dim Xml特売名称 As String
        Dim Xml適用日付 As String
        Dim XmlTENPO As String
        Dim XmlBUMON As String
        Dim XmlSIIRE As String
        Dim XmlSYOHN As String
        Dim XmlTANTO As String
    End Structure

    '**********************************************************************
    '処理概要：商品検索から抽出されたマスタの情報を明細配列にmrsＭＥＩＳＡＩにセットする。
    '   引数 ：商品検索フォームオブジェクト
    '   戻値 ：明細行数
    '**********************************************************************
    Private Function fncSetMeisaiArrayFromSyohn(ByVal objSyohn As frmMT2_SYOHN_SELECT.mFrmMT2_SYOHN_SELECT) As Integer

        Dim intIdx As Integer
        Dim intRow_read As Integer
        Dim strSMsg As String = ""

        Dim intCurrentMaxRow As Integer      '現在の明細最大行数
        Dim aryDelList As Collections.Generic.List(Of Long)

        ' The existing row count is also the index of the first appended row, because grid rows
        ' occupy 0 to MaxMRows-1.
        intCurrentMaxRow = mrsMEISAI.MaxMRows
        aryDelList = New Collections.Generic.List(Of Long)

        'Arrrayサイズを拡張（20行ずつ追加）
        gintReadMax = intCurrentMaxRow + objSyohn.mintOutSYOHN_Max - 1

        ' Example: 5 existing rows and 3 search results give gintReadMax 7, so both arrays are
        ' grown, keeping their contents, to upper bound 27, which leaves room beyond the last row
        ' that can be written.
        ReDim Preserve gudtMeisai(gintReadMax + 20)          '商品マスタ本体
        ReDim Preserve gudtEtc(gintReadMax + 20)             '商品マスタ関連

        '読込行の退避
        intRow_read = intCurrentMaxRow - 1

        ' Duplicates do not advance the row counter, so appended rows stay contiguous; if one of
        ' the 3 results is already in the grid, only rows 5 and 6 are written.
        For intIdx = 0 To objSyohn.mintOutSYOHN_Max - 1
            '入力済みCheck（外部に切り出し）
            If fncCheck_SameJan(objSyohn.mudtOutSYOHN(intIdx).lngCD) = True Then
                '同一JANが入力ずみなら行を加算しない
                aryDelList.Add(objSyohn.mudtOutSYOHN(intIdx).lngCD)
            Else
                '行数を加算
                intRow_read = intRow_read + 1

                '取得値セット
                gudtEtc(intRow_read).strJAN_NM = objSyohn.mudtOutSYOHN(intIdx).strSYOHNNM
                gudtEtc(intRow_read).intBumon = objSyohn.mudtOutSYOHN(intIdx).intBUMON
                gudtEtc(intRow_read).intTax = objSyohn.mudtOutSYOHN(intIdx).intTAX
                ' A product tax class of 9 defers to the department: the department record for the
                ' same company is fetched, and its sales tax class replaces the 9.
                If gudtEtc(intRow_read).intTax = 9 Then
                    '部門売上税区分再取得
                    ReDim gobjBumon.mudtBUMON(0)
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = objSyohn.mudtOutSYOHN(intIdx).intBUMON
                    If gobjBumon.fnc部門_get = True Then
                        gudtEtc(intRow_read).intTax = gobjBumon.mudtBUMON(0).mintURITAX
                    Else
                        ' Only the message text is kept here; it is shown once, after the loop.
                        strSMsg = mXml画面定義.XmlBUMON & "コードが無いデータがありました。 これは対象外となります。"
                        '削除（次行当てC）
                        gudtMeisai(intRow_read).intchkDelete = enmRowDelete.delete
                    End If
                End If
                gudtEtc(intRow_read).intMaker = objSyohn.mudtOutSYOHN(intIdx).intMAKER
                gudtEtc(intRow_read).strHinban = objSyohn.mudtOutSYOHN(intIdx).strHINBAN
                gudtEtc(intRow_read).intColor = objSyohn.mudtOutSYOHN(intIdx).intCOLOR
                gudtEtc(intRow_read).intSize = objSyohn.mudtOutSYOHN(intIdx).intSIZE
                gudtEtc(intRow_read).intClass = objSyohn.mudtOutSYOHN(intIdx).intCLASS
                gudtEtc(intRow_read).decDKIN_SYOHN = objSyohn.mudtOutSYOHN(intIdx).decDKINZ
                gudtEtc(intRow_read).decUKIN_SYOHN = objSyohn.mudtOutSYOHN(intIdx).decUKINZ
                gudtEtc(intRow_read).decDKINS_SYOHN = objSyohn.mudtOutSYOHN(intIdx).decDKINS   '現行外税取込み
                gudtEtc(intRow_read).decUKINS_SYOHN = objSyohn.mudtOutSYOHN(intIdx).decUKINS   '登録時のみ外税取込み
                gudtEtc(intRow_read).decTEIKA_SYOHN = objSyohn.mudtOutSYOHN(intIdx).decTEIKA

                ' intchkDelete is recomputed below from the final tax class, so a row still at 9
                ' after the department lookup ends up marked for deletion whichever branch ran;
                ' the DKIN fields take the master values, the UKIN fields start at zero, and the
                ' BEFOR fields keep the master values.
                With gudtMeisai(intRow_read)
                    .lngJAN = objSyohn.mudtOutSYOHN(intIdx).lngCD
                    .intSTRDATE = fncCheck_CInt(txtSDate.Text)
                    .decDKIN = gudtEtc(intRow_read).decDKIN_SYOHN
                    .decUKIN = 0 '登録時は未設定
                    .decDKINS = gudtEtc(intRow_read).decDKINS_SYOHN
                    .decUKINS = 0 '登録時は未設定
                    ' 部門が無く税区分 9 のままの行は対象外のまま
                    .intchkDelete = IIf(gudtEtc(intRow_read).intTax = 9, enmRowDelete.delete, enmRowDelete.none)
                    .decBEFOR_DKIN = gudtEtc(intRow_read).decDKIN_SYOHN
                    .decBEFOR_UKIN = gudtEtc(intRow_read).decUKIN_SYOHN
                    .decBEFOR_TEIKA = gudtEtc(intRow_read).decTEIKA_SYOHN
                    .intCLASS = gudtEtc(intRow_read).intClass
                End With
            End If
        Next

        ' Reduces gintReadMax by the number of skipped products so that it points at the last
        ' written row; in the example, 7 becomes 6.
        If aryDelList.Count > 0 Then
            gintReadMax = gintReadMax - aryDelList.Count '飛ばしてくれるらしい・・・（2016/02/19）
            strSMsg = "既に入力されている" & mXml画面定義.XmlSYOHN & "がありました。 " & aryDelList(0).ToString & "  等。" & vbCrLf _
                                       & "これらは追加登録されません。"
        End If

        ' If there were both duplicates and a missing department, the duplicate text has
        ' overwritten the department text, so a single dialog is shown.
        If strSMsg <> "" Then MessageBox.Show(strSMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ' Callers receive the index of the first appended row, not the new row count.
        Return intCurrentMaxRow

    End Function

    ''' <summary>
    ''' Returns the selected master code, or -1 if the dialog closes without a selection. A negative
    ''' intMaster selects the same master kind as its absolute value but changes what happens after
    ''' the selection.
    ''' </summary>
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, Optional ByVal lblNM As Control = Nothing) As Long

        Dim lngRtn As Long = -1

        With gFrmMs_Get
            ' Both condition slots are cleared first so that settings left from an earlier call on
            ' the shared dialog do not carry over.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0

            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            If intMaster < 0 Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If
            .mintInKaisya = gintIni会社

            ' Stays True while the dialog is open and is reset to False on exit, whatever the
            ' outcome.
            mblnChk_Cancel = True
            Select Case .mintInMaster
                Case gESMaster.Tenpo
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO & ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999
                Case gESMaster.BUMON
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlBUMON & ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999
                Case gESMaster.SIIRE
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "仕入先:"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999
                ' Store-specific masters are narrowed to the single store typed in txtTenpo, with
                ' From and To equal.
                Case gESMaster.TENBETU_MID, gESMaster.TENBETU
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO & "コード :"
                    .mlngInCond1_From = fncCheck_CLng(txtTenpo.Text)
                    .mlngInCond1_To = fncCheck_CLng(txtTenpo.Text)
                Case Else
            End Select
            ' The dialog is made taller only when a condition row is shown.
            If .mblnInCond1_Flag = True Then
                .Height = 500
                If .mblnInCond2_Flag = True Then .Height = 500 + 25
            End If

        End With
        gFrmMs_Get.ShowDialog()

        With gFrmMs_Get
            If .mblnOutFlag = True Then
                '検索場合分け

                Select Case intMaster
                    ' Only the signed value -14 takes this path: the code is written to
                    ' CntHP.mcntHP_NAME(8), and subTANTO_Get(True) runs with mblnChk_Cancel set to
                    ' False.
                    Case -14    '担当
                        CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        mblnChk_Cancel = False
                        Call subTANTO_Get(True)
                    Case Else
                        mblnChk_Cancel = True
                        ' Any other selection moves focus to the next control while mblnChk_Cancel
                        ' is still True.
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select

                '値を返却
                lngRtn = .mlngOutCD
                ' Trailing spaces are trimmed from the name before it is placed in the label.
                If Not lblNM Is Nothing Then lblNM.Text = .mstrOutNM.TrimEnd
            End If
        End With

        mblnChk_Cancel = False

        Return lngRtn

    End Function


    '**********************************************************************
    '処理概要: 予約売価変更名を取得し、名称と適用日付を表示
    '   引数 : 
    '   戻値 : True=取得成功  False=取得失敗
    '**********************************************************************
    Private Function fncGetDsp_TOKUBAI() As Boolean

        ' Record 0 is keyed by company, store code and price change code, and text that is not
        ' numeric is converted through fncCheck_CInt.
        fncGetDsp_TOKUBAI = False
        ReDim gobjBaiNM.mudtBAINM(0)
        With gobjBaiNM.mudtBAINM(0)
            .mintKAISYA = gintIni会社
            .mintTENPO = fncCheck_CInt(txtTenpo.Text)
            .mintCD = fncCheck_CInt(txtTOKUBAI.Text)
        End With

        If gobjBaiNM.fnc予約売価変更名_get = True Then
            With gobjBaiNM.mudtBAINM(0)
                txtTOKUBAI_NM.Text = .mstrNM
                ' The stored start date is an eight-digit integer, and the format inserts slashes
                ' after the fourth and sixth digits.
                txtSDate.Text = Format(.mintSTRDATE, "0000/00/00")
            End With
            fncGetDsp_TOKUBAI = True
        Else
            ' On failure, both the name and the date are cleared so that rows appended later do
            ' not pick up a stale start date.
            With Me
                .txtTOKUBAI_NM.Text = ""
                .txtSDate.Text = ""
            End With
        End If

    End Function


    ''' <summary>
    ''' Scans the JAN column of the grid rows in order and returns True at the first match; it
    ''' returns False when the grid is empty or no row matches.
    ''' </summary>
    Private Function fncCheck_SameJan(ByVal lngJan As Long) As Boolean

        Dim intIdx As Integer

        fncCheck_SameJan = False

        For intIdx = 0 To mrsMEISAI.MaxMRows - 1

            If lngJan = CLng(mrsMEISAI(intIdx, "JAN").Value) Then
                '入力ずみ
                fncCheck_SameJan = True
                Exit For
            End If
        Next

    End Function

End Class
