' Loads the form's screen definition and handheld-terminal settings, lays out its header panel,
' function-key panel and multi-row detail grid, and imports a fixed-width handheld price-change
' file into the detail arrays. subXml_画面定義_Read fills mXml画面定義 and, through subXml_to_項目Data and
' sub画面項目セット処理, the per-field layout in gudt項目Data, which decides which key text boxes are visible
' and their tab order. The header, function panel and grid setup read captions from mXml画面定義, so
' it must be loaded before them. fncReadHandyIni fills gudtMyIni with the field widths that
' fncToMrsfromHT later gives to the fixed-width parser. subReadHTdata drives the import:
' fncToMrsfromHT turns each record's JAN into product data in gudtMeisai and gudtEtc, then the
' grid is redrawn and the cursor placed, or an error is reported.
#Region "クラスの定義 MT0573"
Imports GrapeCity.Win.ElTabelle
Imports MT0573.frmMT0573
Imports clsSYOHN.mclsSYOHN
Imports clsBUMON.mclsBUMON
Imports clsBAIHN2.mclsBAIHN2
Imports cls共通処理.mcls共通処理


Partial Public Class frmMT0573
    Inherits System.Windows.Forms.Form

#Region "キーコントロール"
#End Region

    ''' <summary>
    ''' Filled by fncReadHandyIni; its ten width strings, in the order checked there, are the column
    ''' widths fncToMrsfromHT passes to the fixed-width parser, so fncReadHandyIni has to succeed
    ''' before an import.
    ''' </summary>
    Public gudtMyIni As HandyIni                   'ヘッダー情報
#Region "定数定義"
    ''' <summary>
    ''' Appended directly to gstrAPL_PATH by subXml_画面定義_Read, so it carries its own leading
    ''' backslash.
    ''' </summary>
    Private Const C_FILE_MyXML As String = "\INI\MT0573_予約入力.xml"      '画面定義ファイル名
    '拡張メニュー
    Private Const F検索 As Integer = 11
    ''' <summary>
    ''' These are slot numbers in the CntFP function-panel arrays; subInit_FuncPanel copies only
    ''' slots 1 to 24 back to its caller, so a key must stay in that range for its enable flag to be
    ''' passed on.
    ''' </summary>
    Private Const F実行 As Integer = 12
    Private Const F担当 As Integer = 13
    Private Const F設定 As Integer = 17
#End Region

#Region "固有変数"
    ''' <summary>
    ''' Set by subXml_画面定義_Read; the header panel, function panel, grid captions and the
    ''' duplicate-JAN message all read names from it, so each of them fails if it runs before the
    ''' definition is loaded.
    ''' </summary>
    Private mXml画面定義 As XmlData
    'ユーザー環境

    Private mintPosX1_mrsJAN As Integer
    ''' <summary>
    ''' Together with mintPosX1_mrsJAN, the left and right x-coordinates of the product code column
    ''' in mrsMEISAI, counted from the left edge of the row header; both are worked out once in
    ''' subSet_MrsPropaty.
    ''' </summary>
    Private mintPosX2_mrsJAN As Integer
#End Region

#Region "Iniファイルの入力処理"
    '******************************************************************************
    '関 数 名：Function fncReadHandyIni()
    '機能／動作：IniファイルからすべてのINI項目を読込み　                     
    '戻り値    ：Integer(0以上:桁数合計  負:異常終了)                                            
    '備考      :                         
    '******************************************************************************
    Private Function fncReadHandyIni() As Integer
        ' The handheld settings are read as Shift_JIS, while the screen definition in
        ' subXml_画面定義_Read uses the system default encoding.
        Dim Encoding_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim XmlSer = New System.Xml.Serialization.XmlSerializer(GetType(HandyIni))
        Dim sRead As System.IO.StreamReader
        Dim intKeta As Integer = 0
        Dim strFullPath As String

        ' Handy_B.xml is preferred; Handy.xml is tried only when it is missing, and -1 means
        ' neither exists.
        strFullPath = My.Application.Info.DirectoryPath + mstrUserDir + "\INI\Handy_B.xml"
        If (My.Computer.FileSystem.FileExists(strFullPath) = False) Then
            strFullPath = My.Application.Info.DirectoryPath + mstrUserDir + "\INI\Handy.xml"
            If (My.Computer.FileSystem.FileExists(strFullPath) = False) Then
                Return -1 '--- -1:初期ファイルが存在しない
            End If
        End If

        ' The reader is opened outside the Try, so a failure to open is thrown to the caller
        ' instead of being returned as -2.
        sRead = New System.IO.StreamReader(strFullPath, Encoding_JIS)

        Try
            ' A deserialization failure closes the reader and returns -2; the reader is closed on
            ' both paths.
            gudtMyIni = XmlSer.Deserialize(sRead)
            sRead.Close()
        Catch ex As Exception
            sRead.Close()
            Return -2
        End Try

        ' Every width is checked before any is summed, so a single non-numeric entry returns -3
        ' with nothing added.
        If IsNumeric(gudtMyIni.Xml桁数_区分) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_店番) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_号機) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_汎用) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_JAN) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_数量) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_日付) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_時刻) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_担当) = False Then Return -3
        If IsNumeric(gudtMyIni.Xml桁数_仕入先) = False Then Return -3

        ' The result is the total record width; for example widths 1, 4, 2, 2, 13, 5, 8, 6, 6 and
        ' 6 give 53.
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_区分)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_店番)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_号機)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_汎用)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_JAN)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_数量)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_日付)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_時刻)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_担当)
        intKeta = intKeta + CInt(gudtMyIni.Xml桁数_仕入先)

        ' A successful result is zero or more, which keeps it apart from the negative error codes
        ' above.
        Return intKeta
    End Function

#End Region


#Region "ハンディデータ取込処理"
    ''' <summary>
    ''' Imports the handheld file from a fixed path under the user directory; each outcome ends
    ''' either with the grid redrawn and the cursor moved, or with a message box.
    ''' </summary>
    Private Sub subReadHTdata()
        Dim intCnt As Integer
        Dim strHTFileName As String
        Dim strMsg As String = ""
        strHTFileName = System.Windows.Forms.Application.StartupPath + mstrUserDir + "\Handy\HtBaihen.dat"
        If My.Computer.FileSystem.FileExists(strHTFileName) = True Then


            ' A negative count means a record failed partway; rows stored before the failure stay
            ' in the arrays, but the grid is not redrawn.
            intCnt = fncToMrsfromHT(strHTFileName)

            If intCnt >= 0 Then
                ' The last multi-row's header caption is set to the row total, so with MaxMRows at
                ' 35 it reads 35.
                mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = mrsMEISAI.MaxMRows.ToString
                sub表示MrsGrid(intCnt, 1)
                ' Runs after the grid is filled, so the check sees the imported rows.
                Call fncCheck_RedundantJan(-1)

                mrsMEISAI.Focus()

                ' The active cell is first set to the NEW_DKIN column, then moved to the last
                ' multi-row and to its last column cell.
                mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                mrsMEISAI.KeyAction(MKeyAction.LastMRowCell)
                mrsMEISAI.KeyAction(MKeyAction.LastColumnCell)
            Else
                strMsg = "データ取込みでエラーが発生しました。" + ControlChars.NewLine
                strMsg = strMsg + "      処理を中止します"
                Call System.Windows.Forms.MessageBox.Show(strMsg, _
                          "確認", _
                          System.Windows.Forms.MessageBoxButtons.OK, _
                          System.Windows.Forms.MessageBoxIcon.Exclamation)

            End If


        Else
            strMsg = "取込み用のハンディーデータはありません"
            Call System.Windows.Forms.MessageBox.Show(strMsg, _
                      "確認", _
                      System.Windows.Forms.MessageBoxButtons.OK, _
                      System.Windows.Forms.MessageBoxIcon.Asterisk)
        End If

    End Sub

    ''' <summary>
    ''' Parses each fixed-width record, skips JANs already entered, and fills gudtMeisai and gudtEtc
    ''' from index 1 upward; it returns the number of rows stored, or -1 when a record throws.
    ''' </summary>
    Private Function fncToMrsfromHT(ByVal strFileName As String) As Integer
        Dim intCnt As Integer
        Dim strTmp() As String
        Dim lstrMsg As String = ""
        Dim lblnRet As Boolean
        Dim listJAN As New List(Of Long)
        intCnt = 0

        ' Progress text is shown in slot 5 of the function panel, and Refresh repaints it before
        ' the read starts; the same slot is cleared afterward by giving it an empty message.
        CntFP.mcntFPstrMsg = "ハンディーの売価変更データを取込み中・・・"
        CntFP.cntsubFP_Disp(5)

        Call CntFP.Refresh()

        Using prsHT As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName)
            With prsHT
                ' TrimWhiteSpace is off, so each field keeps its padding exactly as cut. The
                ' widths are taken from gudtMyIni outside the Try below, so a missing or bad width
                ' throws out of the function instead of returning -1.
                .TextFieldType = FileIO.FieldType.FixedWidth
                .TrimWhiteSpace = False

                'データ読込
                Call .SetFieldWidths(gudtMyIni.Xml桁数_区分, _
                                     gudtMyIni.Xml桁数_店番, _
                                     gudtMyIni.Xml桁数_号機, _
                                     gudtMyIni.Xml桁数_汎用, _
                                     gudtMyIni.Xml桁数_JAN, _
                                     gudtMyIni.Xml桁数_数量, _
                                     gudtMyIni.Xml桁数_日付, _
                                     gudtMyIni.Xml桁数_時刻, _
                                     gudtMyIni.Xml桁数_担当, _
                                     gudtMyIni.Xml桁数_仕入先)

                ' Both arrays are reset to 21 slots; index 0 is never used because intCnt is
                ' raised to 1 before the first store. The product and department lookup buffers
                ' are cut to one entry, which every record reuses.
                ReDim gudtMeisai(20), gudtEtc(20)
                ReDim gobjSYOHN.mudtSYOHN(0)
                ReDim gobjBumon.mudtBUMON(0)


                While Not .EndOfData
                    Try
                        strTmp = .ReadFields()
                        ' Field 4 is the JAN and field 1 the store number, following the width
                        ' order; a JAN that fncCheck_SameJan reports is only collected for the
                        ' message and takes no row or count.
                        lblnRet = fncCheck_SameJan(CType(strTmp(4), Long))
                        If lblnRet = True Then
                            listJAN.Add(CType(strTmp(4), Long))
                            Continue While
                        End If
                        intCnt = intCnt + 1

                        ' With the first 21 slots, the 21st stored record finds Length 21 <= 21,
                        ' and both arrays grow to 41 slots with their contents kept; they always
                        ' grow together, so gudtEtc stays as long as gudtMeisai.
                        If gudtMeisai.Length <= intCnt Then
                            'データエリアを拡張する
                            ReDim Preserve gudtMeisai(20 + intCnt)
                            ReDim Preserve gudtEtc(20 + intCnt)
                        End If
                        With gobjSYOHN
                            '会社コード設定
                            .mudtSYOHN(0).mintKAISYA = gintIni会社
                            ' The lookup key is the configured company, the store from the record
                            ' and the JAN.
                            .mudtSYOHN(0).mintTENPO = CType(strTmp(1), Integer)
                            .mudtSYOHN(0).mlngCD = CType(strTmp(4), Long)
                            'JANコードから商品情報を取得する。
                            lblnRet = gobjSYOHN.fnc商品_get()
                            ' A product that is not registered still gets a row, marked with
                            ' intchkDelete = enmRowDelete.delete, and lstrMsg keeps only the most recent error text.
                            If lblnRet = False Then
                                lstrMsg = gstrMsg商品未登録
                                gudtMeisai(intCnt).intchkDelete = enmRowDelete.delete
                            End If
                            ' A product whose tax value is 9 takes its department's tax value
                            ' instead; the department lookup runs only in that case.
                            If gobjSYOHN.mudtSYOHN(0).mintURITAX = 9 Then
                                gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                                gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
                                lblnRet = gobjBumon.fnc部門_get()
                                If lblnRet Then
                                    gobjSYOHN.mudtSYOHN(0).mintURITAX = gobjBumon.mudtBUMON(0).mintURITAX
                                Else
                                    lstrMsg = gstrMsg部門未登録
                                    gudtMeisai(intCnt).intchkDelete = enmRowDelete.delete
                                End If
                            End If

                            ' These fields are written even for rows marked for deletion, from
                            ' whatever the lookup buffer holds after the failed lookup.
                            gudtMeisai(intCnt).lngJAN = gobjSYOHN.mudtSYOHN(0).mlngCD
                            ' Every imported row gets the date currently in the header date box,
                            ' not a date from the record.
                            gudtMeisai(intCnt).intSTRDATE = fncCheck_CInt(txtSDate.Text)
                            gudtMeisai(intCnt).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
                            gudtMeisai(intCnt).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS
                        End With
                        '-------------------------------------
                        Call subSet_EtcArray(intCnt, gobjSYOHN.mudtSYOHN(0))
                        gudtMeisai(intCnt).intCLASS = gobjSYOHN.mudtSYOHN(0).mintCLASS

                    Catch ex As Exception
                        ' Any conversion or lookup exception stops the read at that record and
                        ' makes the result -1; the progress text is still cleared and the messages
                        ' below are still shown.
                        intCnt = -1
                        Exit While
                    End Try
                End While
            End With
        End Using

        'ハンディタブ　取込中（非表示）
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        ' When duplicates were skipped, this replaces any product or department error text, and
        ' only the first skipped JAN is named, followed by 等.
        If listJAN.Count > 0 Then
            lstrMsg = "既に入力されている" + mXml画面定義.XmlSYOHN + "がありました。 " + listJAN.Item(0).ToString + "  等。" + ControlChars.NewLine
            lstrMsg = lstrMsg + "これらは追加登録されません。" + ControlChars.NewLine
        End If

        ' The closing phrase is added to whichever message is left, duplicate or lookup error.
        If lstrMsg <> "" Then
            'データを取り込み中にエラーが発生しました。
            lstrMsg = lstrMsg & "  のデータがありました。 確認して下さい。"
            Call System.Windows.Forms.MessageBox.Show(lstrMsg, _
                          "確認", _
                          System.Windows.Forms.MessageBoxButtons.OK, _
                          System.Windows.Forms.MessageBoxIcon.Exclamation)
        End If

        ' Duplicates are not counted, so 10 records with 2 already entered return 8.
        Return intCnt
    End Function
#End Region

#Region "初期化処理"
    '******************************************************************************
    '関 数 名：Sub subInit_HeadPanel()
    '機能／動作：ヘッダ情報の初期表示　
    '戻り値    ：
    '備考      :                         
    '******************************************************************************
    Private Sub subInit_HeadPanel()
        ' Slots 0 to 2 hold title, program name and version; from slot 3 they come in label/value
        ' pairs for store, terminal and staff, with labels taken from the screen definition where
        ' it has one.
        With CntHP
            Call .mcntHP_Init()

            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrName
            .mcntHP_NAME(2) = gstrVER

            .mcntHP_NAME(3) = mXml画面定義.XmlTENPO + "番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString
            .mcntHP_NAME(7) = mXml画面定義.XmlTANTO + ":"
            .mcntHP_NAME(8) = glngIni担当者.ToString

        End With

        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            .KeyPreview = True
            ' The window title drops spaces from the screen title, so a title of "売価 変更" gives
            ' "MT0573売価変更".
            .Text = "MT0573" & Replace(.CntHP.mcntHP_NAME(0), " ", "")

            .lbl処理区分.BorderStyle = BorderStyle.None


        End With


        'キーコントロールの表示属性設定
        With Me
            ' Each key box's Tag holds its KeyCtrl index and mctrlKey holds the box at that index,
            ' so code can map either way between control and field.
            .txtTenpo.Tag = KeyCtrl.店舗
            .txtTOKUBAI.Tag = KeyCtrl.予約番号
            .txtTOKUBAI_NM.Tag = KeyCtrl.特売名称
            .txtSDate.Tag = KeyCtrl.適用日付

            mctrlKey(KeyCtrl.店舗) = .txtTenpo
            mctrlKey(KeyCtrl.予約番号) = .txtTOKUBAI
            mctrlKey(KeyCtrl.特売名称) = .txtTOKUBAI_NM
            mctrlKey(KeyCtrl.適用日付) = .txtSDate
        End With

    End Sub


    '******************************************************************************
    '関 数 名：Sub subInit_FuncPanel
    '機能／動作：拡張メニュー項目の初期表示　
    '戻り値    ：
    '備考      :                         
    '******************************************************************************
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)

        Dim intCnt As Integer

        With Me.CntFP
            Call .mcntFP_Init()

            ' Slot 0 is enabled but never copied out, since the loop below starts at 1.
            .mcntFPintF_FUNC(0) = True
            '終了　使用可
            .mcntFPintF_FUNC(F終了) = True
            .mcntFPstrL_NAME(F終了) = "F1"
            .mcntFPstrB_NAME(F終了) = "終了"
            .mcntFPcolBColor(F終了) = Color.LightCoral
            .mcntFPcolFColor(F終了) = Color.Black
            '中止　使用不可
            .mcntFPintF_FUNC(F中止) = False
            .mcntFPstrL_NAME(F中止) = "F3"
            .mcntFPstrB_NAME(F中止) = "中止"
            .mcntFPcolBColor(F中止) = Color.LightPink
            .mcntFPcolFColor(F中止) = Color.Red
            'HT取込　使用不可
            .mcntFPintF_FUNC(F取込HT) = False
            .mcntFPstrL_NAME(F取込HT) = "F5"
            .mcntFPstrB_NAME(F取込HT) = "HT取込"
            .mcntFPcolBColor(F取込HT) = gcolBフリー
            .mcntFPcolFColor(F取込HT) = gcolF取込HT
            '新規　使用不可
            .mcntFPintF_FUNC(F新規) = False
            .mcntFPstrL_NAME(F新規) = "F6"
            .mcntFPstrB_NAME(F新規) = "新規"
            .mcntFPcolBColor(F新規) = gcolB新規
            .mcntFPcolFColor(F新規) = gcolF新規
            '商品選択　使用不可
            .mcntFPintF_FUNC(F商品選択) = False
            .mcntFPstrL_NAME(F商品選択) = "F7"
            .mcntFPstrB_NAME(F商品選択) = mXml画面定義.XmlSYOHN
            .mcntFPcolBColor(F商品選択) = gcolB変更
            .mcntFPcolFColor(F商品選択) = gcolF商品選択
            '削除　使用不可
            .mcntFPintF_FUNC(F削除) = False
            .mcntFPstrL_NAME(F削除) = "F8"
            .mcntFPstrB_NAME(F削除) = "削除"
            .mcntFPcolBColor(F削除) = gcolB削除
            .mcntFPcolFColor(F削除) = gcolF削除
            '値引　使用不可
            .mcntFPintF_FUNC(F値引) = False
            .mcntFPstrL_NAME(F値引) = "F9"
            .mcntFPstrB_NAME(F値引) = "値引"
            .mcntFPcolBColor(F値引) = gcolB印字
            .mcntFPcolFColor(F値引) = gcolF印字

            '検索　使用不可
            .mcntFPintF_FUNC(F検索) = False
            .mcntFPstrL_NAME(F検索) = "F11"
            .mcntFPstrB_NAME(F検索) = "検索"
            .mcntFPcolBColor(F検索) = Color.LightGray
            .mcntFPcolFColor(F検索) = Color.Black
            '実行　使用不可
            .mcntFPintF_FUNC(F実行) = False
            .mcntFPstrL_NAME(F実行) = "F12"
            .mcntFPstrB_NAME(F実行) = "実行"
            .mcntFPcolBColor(F実行) = Color.WhiteSmoke
            .mcntFPcolFColor(F実行) = Color.DarkGreen
            '担当者設定
            .mcntFPintF_FUNC(F担当) = True
            ' The staff and setup keys show "F1 " and "F5 " with a trailing space, labels that
            ' differ from the "F1" and "F5" of the exit and import keys.
            .mcntFPstrL_NAME(F担当) = "F1 " 'F1
            .mcntFPstrB_NAME(F担当) = mXml画面定義.XmlTANTO
            .mcntFPcolBColor(F担当) = Color.LightGray
            .mcntFPcolFColor(F担当) = Color.Black

            '初期設定　使用可
            .mcntFPintF_FUNC(F設定) = True
            .mcntFPstrL_NAME(F設定) = "F5 "
            .mcntFPstrB_NAME(F設定) = "設定"
            .mcntFPcolBColor(F設定) = Color.LightGray
            .mcntFPcolFColor(F設定) = Color.Black

            ' Copies enable flags 1 to 24 into the caller's array, which needs an upper bound of
            ' at least 24; here import, new, delete and the other edit keys start disabled.
            For intCnt = 1 To 24
                blnFkeyUse(intCnt) = .mcntFPintF_FUNC(intCnt)
            Next
        End With
    End Sub

#End Region

#Region "MultiRowのプロパティ設定"
    '機能      :マルチロウシートのプロパティ設定
    Private Sub subSet_MrsPropaty()

        With Me.mrsMEISAI
            '1行おきに色を変更する
            .AlternateMRowColor = True
            ' Alternate multi-rows cycle between white and light cyan.
            .MRowColorPattern = New Color() {Color.White, _
                                             Color.FromArgb(192, 255, 255)}

            ' Enter moves to the next column.
            Dim actKeys() As MKeyAction = _
              {MKeyAction.NextColumn}
            .Shortcuts.Add(System.Windows.Forms.Keys.Return, actKeys)

            Dim AcKeys() As Integer = {-1}
            .Shortcuts.Add(System.Windows.Forms.Keys.F4, AcKeys)

            .KeepHighlighted = False
            .EditType = EditType.CurrentCellMode
            .HighlightEditText = True
            .ExitOnArrows = True
            ' Users cannot add multi-rows themselves, so new rows must be added by code such as
            ' the import.
            .AllowUserToAddMRows = False

            .ColumnHeaders(0, 0).Caption = "メーカー"
            .ColumnHeaders(1, 0).Caption = mXml画面定義.XmlSYOHN + "コード"
            .ColumnHeaders(2, 0).Caption = "品番"
            .ColumnHeaders(3, 0).Caption = mXml画面定義.XmlSYOHN + "名称"
            .ColumnHeaders(4, 0).Caption = "カラー"
            .ColumnHeaders(5, 0).Caption = "サイズ"

            ' For example, a 40 px row header, a column 0 of 80 px and a column 1 of 120 px give
            ' 120 and 240, the x-span of the product code column.
            mintPosX1_mrsJAN = .RowHeaders.GetColumnWidth(0) + .ColumnHeaders(0, 0).Size.Width
            mintPosX2_mrsJAN = mintPosX1_mrsJAN + .ColumnHeaders(1, 0).Size.Width


        End With
    End Sub

#End Region

#Region "XMLファイルの読込み"
    '******************************************************************************
    '機能      :画面定義XMLファイルから画面項目定義を取得する
    '引数      :無し
    '戻り値    :無し
    '備考      :
    '******************************************************************************
    Private Sub subXml_画面定義_Read()
        Dim sRead As System.IO.StreamReader = Nothing
        Dim XmlSer As System.Xml.Serialization.XmlSerializer
        Dim strFullPath As String

        ' The screen definition lives under gstrAPL_PATH, not under the user directory used for
        ' the handheld files.
        strFullPath = gstrAPL_PATH + C_FILE_MyXML

        XmlSer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

        ' The file open, the field split and the screen setup run inside this Try, so a missing
        ' file or a short or non-numeric CSV entry also ends the program through the End below.
        Try
            sRead = New System.IO.StreamReader(strFullPath, System.Text.Encoding.Default)
            mXml画面定義 = XmlSer.Deserialize(sRead)
            sRead.Close()
            Call subXml_to_項目Data()
            Call sub画面項目セット処理()
        Catch ex As Exception
            ' sRead is still Nothing when the open itself failed, which is why it is checked
            ' before closing.
            If sRead IsNot Nothing Then sRead.Close()

            Dim strMsg As String
            ' After the message, End stops the whole application at once, so no code after this
            ' call runs on failure.
            strMsg = "運用設定情報の取得エラー" + ControlChars.NewLine + "プログラムを終了します"
            System.Windows.Forms.MessageBox.Show(strMsg, _
                                                 "確認", _
                                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                                 System.Windows.Forms.MessageBoxIcon.Exclamation)
            End
        End Try

    End Sub

    '******************************************************************************
    '機能      :XMLから取得した運用データを項目Dataの領域へ移送する
    '引数      :無し
    '戻り値    :無し
    '備考      :
    '******************************************************************************
    Private Sub subXml_to_項目Data()
        Dim strSplit() As String

        ' Slots 0 and 1 take only a name: the screen title and the printer name.
        gudt項目Data(0).strName = mXml画面定義.XmlTitle
        gudt項目Data(1).strName = mXml画面定義.XmlMyPrinter  'WS用追加

        ' Each key field's definition is a single comma-separated string, split into the
        ' nine-entry layout that sub各項目定義変換処理 reads.
        strSplit = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strSplit, KeyCtrl.店舗)
        strSplit = Split(mXml画面定義.Xml予約番号, ",")
        Call sub各項目定義変換処理(strSplit, KeyCtrl.予約番号)
        strSplit = Split(mXml画面定義.Xml特売名称, ",")
        Call sub各項目定義変換処理(strSplit, KeyCtrl.特売名称)
        strSplit = Split(mXml画面定義.Xml適用日付, ",")
        Call sub各項目定義変換処理(strSplit, KeyCtrl.適用日付)

    End Sub
    '******************************************************************************
    '機能      :XMLから取得した運用データを項目Dataの領域へ設定する
    '引数      :strData() - CSV項目を分割した単位で受け取る
    '          :intI - Data領域のカウンター
    '戻り値    :無し
    '備考      :
    '******************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Entries 0 to 8 are name, level, initial value, tab index, tab stop, focus, default and
        ' two memos; entries 1 to 5 are assigned straight from text and rely on implicit
        ' conversion.
        With gudt項目Data(intI)
            .strName = strData(0)
            .intLevel = strData(1)
            .intInit = strData(2)
            .intIndex = strData(3)
            .intTabStop = strData(4)
            .intFocus = strData(5)
            ' The default and first memo are trimmed on both sides, the second memo only at the
            ' end.
            .strNewSet = strData(6).Trim         'デフォルト値
            .strMemo1 = strData(7).Trim.TrimEnd
            .strMemo2 = strData(8).TrimEnd
        End With
    End Sub

    '******************************************************************************
    '機能      :項目定義情報に基づいて画面項目を設定する
    '引数      :無し
    '戻り値    :無し
    '備考      :
    '******************************************************************************
    Private Sub sub画面項目セット処理()
        ' Only the store field has a comment label, and the event name has no heading label, so
        ' Nothing is passed for it.
        With Me
            Call subSet画面項目属性(KeyCtrl.店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            Call subSet画面項目属性(KeyCtrl.予約番号, .lbl特売CD, .txtTOKUBAI)
            Call subSet画面項目属性(KeyCtrl.特売名称, Nothing, .txtTOKUBAI_NM)
            Call subSet画面項目属性(KeyCtrl.適用日付, .lblSDate, .txtSDate)
        End With
    End Sub

    '******************************************************************************
    '機能      :項目単位の情報に基づいて項目属性を設定する
    '引数      :intI - gudt項目DAta項目をローカル変数へ移す
    '         :lbl項目名 - 項目名のヘッダーラベル
    '          :NnsTxt - それぞれの項目入力テキストボックス
    '戻り値    :無し
    '備考      :
    '******************************************************************************
    Private Sub subSet画面項目属性(ByVal intI As Integer, _
                             ByVal lbl項目名 As Label, _
                             ByVal NnsTxt As Control, _
                             Optional ByVal lblコメント As Label = Nothing _
                             )
        '--- 初期値：非表示
        If Not lbl項目名 Is Nothing Then lbl項目名.Visible = False
        ' Everything is hidden first, so a field whose level is 0 or below stays hidden and keeps
        ' its designer tab settings.
        NnsTxt.Visible = False
        If Not lblコメント Is Nothing Then lblコメント.Visible = False

        With gudt項目Data(intI)
            If .intLevel > 0 Then
                If Not lbl項目名 Is Nothing Then lbl項目名.Visible = True
                NnsTxt.Visible = True

                If Not lbl項目名 Is Nothing Then lbl項目名.Text = Trim(.strName)

                ' Tab order and tab stop come from the definition, so the XML, not the designer,
                ' decides how focus moves through the visible key fields.
                NnsTxt.TabIndex = .intIndex
                NnsTxt.TabStop = .intTabStop

                If Not lblコメント Is Nothing Then lblコメント.Visible = True
            End If
        End With
    End Sub

#End Region
End Class
#End Region
