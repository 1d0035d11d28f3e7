' Holds the form's start-up, function-key dispatch and registration logic. subInitDB loads master
' data, makes sure a valid staff code is set, resets the screen and applies store defaults.
' KeyDown turns F1–F24 into a panel key number, and the panel raises cntFkey_Down, which
' CntFP_cntFkey_Down dispatches to close, reset, import, product selection, discount,
' registration, staff and settings actions. The mblnFkeyUse flags are shared state: sub画面初期化 and
' sub処理区分Fkey設定 fill them, and subFkey_Function pushes them to the panel. Registration in fnc実行処理
' validates the data, asks for stores, upserts names, deletes the old rows, inserts the details
' and can then apply them at once.
Option Strict Off
Option Explicit On

Imports GrapeCity.Win.ElTabelle
Imports System.Xml.Serialization
Imports System.IO


Partial Public Class frmMT0573
    Inherits System.Windows.Forms.Form

    '-------- XML用の設定 -------------

    ' Fキーの設定

    Dim mblnERR_On As Boolean      '------中止バタンでの画面初期化を禁止
    ''' <summary>
    ''' True only while the Up key is moving focus backwards, so handlers that run during that focus
    ''' change can tell it apart from a normal move.
    ''' </summary>
    Dim mblnFlgUpKey As Boolean    '------ " MultiRow内の Key Action " のフラグ

    '------- Dbclick及び連続クリックのエラー対策用--------


    '-----------------------------------------------------------------------
    ' 初期情報取得
    '-----------------------------------------------------------------------
    Private Sub subInitDB()
        '-----------------------------------------------------------------------

        Dim strMsg As String

        'マウスカーソルを砂時計にする
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        ' The message text is assigned first so that this display call shows it. The repaint that
        ' follows makes it visible before the blocking database load starts.
        CntFP.cntsubFP_Disp(5) 'cntFkeyPanel のSubを直接呼ぶ

        CntFP.Refresh()
        ' An empty return means success. Any other text is treated as an error message, shown, and
        ' then the application ends through the End statement, so none of the set-up below runs.
        strMsg = modMT0573.fncInitDB()
        If strMsg <> "" Then
            Me.Cursor = System.Windows.Forms.Cursors.Default 'マウスカーソルを標準に戻す

            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End '---------------------------------------------------------------------
        End If


        ' Fills the store combo before any store code is assigned to the text box.
        Call subMF_Index_Get_Tenpo(Me.cboTenpo)     ' 店舗名の設定

        ' 担当者チェック
        Call subTANTO_Get(False)

        '初期値を取得する
        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString
        ' Repeats the staff check while the code in header slot 8 is zero or negative. Only a
        ' successful check, through subTANTO_OK, writes a new formatted code into that slot.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0    '不正の場合
            Call subTANTO_Get(False)
        Loop

        ' Redraws the header so it shows the staff code and name that the check settled on.
        Me.CntHP.mcntHP_Disp()

        ' Runs with False, so flags, controls and the grid are fully reset before the store
        ' defaults below are applied. It must come first because it re-enables the store controls
        ' in the 99999 case.
        Call sub画面初期化(False) ''画面の初期化 = キー項目以外

        If gintIni処理店舗 <> 99999 Then '-- 99999 は全社 権限
            '---   強制的に処理店舗をセット                                      '
            Me.txtTenpo.Text = gintIni処理店舗.ToString
            ' Locks the store so it cannot be changed. sub画面初期化 re-enables these controls only
            ' when gintIni処理店舗 is 99999, so the lock survives later resets.
            Me.txtTenpo.Enabled = False
            Me.cboTenpo.Enabled = False
            ' Looks up the store name in gdtbTENPO by its code.
            Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)

            Me.txtTOKUBAI.Focus()

        Else
            '---   通常の店舗初期値をセット
            Me.txtTenpo.Text = gintIni店舗.ToString
            Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)

            Me.txtTOKUBAI.Focus()
        End If

        ' Loads the special-sale list for whatever store is now in txtTenpo, so this call has to
        ' follow the store assignment.
        subMF_Index_Get_BaiNM(Me.txtTenpo.Text, Me.cboTOKUBAI)

        ' Cleared last so that key-press checks resume only after the form is fully set up.
        mblnChk_Cancel = False '-----(テキストボックス)入力中KeyPress時のチェック中止フラグ

        'マウスカーソルを標準に戻す
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    '-----------------------------------------------------------------------
    'Fキーの制御処理
    '-----------------------------------------------------------------------
    Private Sub subFkey_Function()
        ' Fキーの入力可不能制御
        'F(n)に対して表示　可不能　をセット
        Dim i As Integer
        ' Copies flags 1 to 24 into the panel, so mblnFkeyUse must have at least 25 elements. The
        ' display call then redraws the keys with the new states.
        For i = 1 To 24
            CntFP.mcntFPintF_FUNC(i) = mblnFkeyUse(i)
        Next i

        ' 表示処理
        CntFP.cntsubFP_Disp(1)

    End Sub

    '-----------------------------------------------------------------------
    '画面の初期化 = キー項目以外
    '-----------------------------------------------------------------------
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)

        ' Raised so that value changes made by the reset do not trigger per-field checks. It is
        ' lowered again at the end of this method.
        mblnChk_Cancel = True  '(テキストボックス)入力中KeyPress時のチェック中止フラグ
        Call subInit_KeyControl(blnKeyInit)  '処理区分 & キーのコントロール初期化

        ' Every reset returns to Free mode. The first product selection later switches the mode to
        ' 新規.
        genmMode = 処理Mode.Free

        Call sub処理区分画面設定(genmMode) '処理Modeにより画面を設定する

        ' The settings dialog calls this with True, which re-lays out only the items. In that case
        ' control states, key flags and the entered grid rows are kept.
        If blnKeyInit = False Then
            With Me
                If Not .pnlKey.Enabled Then
                    .pnlKey.Enabled = True
                End If
                ' The store controls are reopened only for the 99999 value. For a fixed store they
                ' stay locked, as subInitDB left them.
                If gintIni処理店舗 = 99999 AndAlso Not .txtTenpo.Enabled Then
                    If Not .txtTenpo.Enabled Then .txtTenpo.Enabled = True
                    If Not .cboTenpo.Enabled Then .cboTenpo.Enabled = True
                End If
                If Not .txtTOKUBAI.Enabled Then .txtTOKUBAI.Enabled = True
                If Not .cboTOKUBAI.Enabled Then .cboTOKUBAI.Enabled = True
            End With

            ' In Free mode the enabled keys are exit, cancel and staff. Settings is also enabled
            ' unless mblnModeASP is True. Import, product selection, delete, discount, search and
            ' execute are disabled.
            mblnFkeyUse(F終了) = True
            mblnFkeyUse(F中止) = True
            mblnFkeyUse(F取込HT) = False
            mblnFkeyUse(F商品選択) = False
            mblnFkeyUse(F削除) = False
            mblnFkeyUse(F値引) = False
            mblnFkeyUse(F検索) = False
            mblnFkeyUse(F実行) = False
            mblnFkeyUse(F担当) = True
            mblnFkeyUse(F設定) = Not mblnModeASP
            Call subFkey_Function()

            'MultiRowの明細部が既にセットされていたら、初期化する。
            If 0 < mrsMEISAI.MaxMRows Then
                ' Clear empties the cells, and setting MaxMRows to 0 removes the rows themselves.
                mrsMEISAI.Clear()

                mrsMEISAI.MaxMRows = 0
            End If
            ' Both ReDim statements discard the old contents and leave elements 0 to 20. Setting
            ' gintReadMax to 0 records that no rows have been read yet.
            ReDim gudtMeisai(20)
            ReDim gudtEtc(20)
            gintReadMax = 0
        End If

        mblnChk_Cancel = False  '(テキストボックス)入力中KeyPress時のチェック中止フラグ

    End Sub

    '-----------------------------------------------------------------------
    'KeyDown イベント(Form) 
    '   制御キー(タブキー・矢印キー) & Fキーの設定
    '-----------------------------------------------------------------------
    Private Sub frmMT0573_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '-----------------------------------------------------------------------

        If e.KeyCode = Keys.ShiftKey Then
            ' While Shift is held the panel is drawn differently. KeyUp restores the normal
            ' display when Shift is released.
            CntFP.cntsubFP_Disp(2)
        ElseIf e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F24 Then
            ' Keys.F1 is 112, so subtracting 111 gives 1 for F1 and 24 for F24. The panel checks
            ' that number and raises cntFkey_Down with it.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        ElseIf e.KeyCode = Keys.Up Then

            ' The grid and the store box handle the Up key themselves. For any other control it
            ' moves focus to the previous tab stop.
            If Me.ActiveControl Is mrsMEISAI OrElse Me.ActiveControl Is txtTenpo Then
                ' 無処理
            Else
                ' The flag is held True only for the duration of the backward SelectNextControl
                ' call.
                mblnFlgUpKey = True
                Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                mblnFlgUpKey = False
            End If

        ElseIf e.KeyCode = Keys.Down Then

            ' The grid and the start-date box are excluded. Everywhere else, Down moves focus to
            ' the next tab stop.
            If Me.ActiveControl Is mrsMEISAI OrElse Me.ActiveControl Is txtSDate Then
                ' 無処理
            Else
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
            End If
        ElseIf e.KeyCode = Keys.PageUp Then
            '-- 無処理

        ElseIf e.KeyCode = Keys.PageDown Then
            '-- 無処理
        End If

        'ノーマルではシフト + TAB は 動作しない
    End Sub

    '-----------------------------------------------------------------------
    'KeyUp イベント(Form) 
    '   Shift解除時に Fキーもとにもどす
    '-----------------------------------------------------------------------
    Private Sub frmMT0573_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        '-----------------------------------------------------------------------
        If e.KeyCode = Keys.ShiftKey Then
            ' Returns the panel to its normal display once Shift is released.
            CntFP.cntsubFP_Disp(1)
        End If

    End Sub

    '-----------------------------------------------------------------------
    ' ファンクションキー上のマウス処理
    '-----------------------------------------------------------------------
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
        '-----------------------------------------------------------------------
        If Not e Then
            ' When e is False, exit checks and key-press checks are switched back on. When e is
            ' True on the exit, cancel or staff key, both are suspended, so leaving a field to
            ' press those keys skips field validation.
            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        ElseIf F終了 = intI Or F中止 = intI Or F担当 = intI Then
            NnsTextBox.NnsTextBox.NnsExitCheckSh = False
            mblnChk_Cancel = True
        End If
    End Sub

    '-----------------------------------------------------------------------
    ' ファンクションキー押下処理
    '-----------------------------------------------------------------------
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        '-----------------------------------------------------------------------

        Select Case e
            ' The panel number e is matched against the F-key constants. Search has no action, and
            ' any other value is ignored.
            Case F終了 'Fkey 終了(F1)
                Me.Close()
            Case F中止 'F3
                ' History enabling is restored before the reset. The reset then returns to Free
                ' mode, clears the message and puts focus back on the key controls.
                Call EnabledHist(True)    '伝票歴照会

                Call sub画面初期化(False) '画面の初期化

                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                subSetFocus_KeyControl() '処理区分 & キーのフォーカスセット

            Case F取込HT 'F5 HT取込
                Call subReadHTdata() '履歴データの読込み
            Case F商品選択 'F7 商品選択

                '-------- フォーム(MT2_SYOHN_SELECT)を呼び出す
                Dim frm As New frmMT2_SYOHN_SELECT.mFrmMT2_SYOHN_SELECT

                With frm

                    ' The selection dialog receives the company, the current store, multi-select
                    ' mode and the same price basis as this form's radio buttons.
                    .CommDB = gobjCommDB
                    .mintInKaisya = gintIni会社
                    .mintInTENPO = fncCheck_CInt(Me.txtTenpo.Text)
                    .mblnMultiSelect = True
                    .rbn定価.Checked = Me.rbn定価.Checked
                    .rbn売単価.Checked = Me.rbn売単価.Checked
                    .mbln初期表示 = False
                End With

                '------ MASTERを呼んでデータを取得  フォーム(MT2_SYOHN_SELECT)を呼び出す
                frm.ShowDialog()
                ' Repaints the form after the modal dialog closes.
                Me.Refresh() 'フォームの再描画

                ' Acts only when the dialog reports output and at least one product was chosen.
                ' The first selection made in Free mode switches to 新規 and updates both the screen
                ' and the keys.
                If frm.mblnOutFlag = True And 0 < frm.mintOutSYOHN_Max Then
                    If genmMode = 処理Mode.Free Then
                        genmMode = 処理Mode.新規
                        Call sub処理区分画面設定(genmMode)
                        Call sub処理区分Fkey設定(genmMode)
                    End If
                    ' rMax is the row count returned after copying the chosen products into the
                    ' detail arrays. The grid is then drawn from gintReadMax up to rMax.
                    Dim rMax As Integer = fncSetMeisaiArrayFromSyohn(frm)

                    Call sub表示MrsGrid(gintReadMax, rMax)

                    ' Labels the last row with its 1-based number. For example, when rMax is 5,
                    ' row index 4 gets the caption "5".
                    Me.mrsMEISAI.RowHeaders(rMax - 1, 0, 0).Caption = rMax.ToString

                    '新規行 フォーカスへ
                    Me.mrsMEISAI.Focus()
                    ' Puts the cursor on the last row's NEW_DKIN cell, switches it to entry mode
                    ' and then advances with EnterNextRow.
                    Me.mrsMEISAI.ActiveMRowIndex = rMax - 1
                    Me.mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                    Me.mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.EntryMode) 'セルを編集可能にする
                    Me.mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.EnterNextRow)
                End If
                ' The dialog is disposed only after its output fields have been read above.
                frm.Dispose()
                frm = Nothing
            Case F値引 'Fkey 値引額の設定(F9)
                Call Set値引額()
            Case F検索 'F11(検索)

            Case F実行 'F12 登録実行処理
                '二重に押されたら|中止を選択|で戻ってくる

                If mblnDoubleAction Then Exit Sub '強制中断

                ' Registration does not start unless this check passes.
                If chkTekiyouSumi(2) = False Then Exit Sub

                Dim rc As Boolean
                ' fnc実行処理 sets mblnDoubleAction to True on entry, and it is cleared below after
                ' every outcome. A second press that arrives while it is set returns early at the
                ' check above.
                rc = fnc実行処理(genmMode) 'データ処理

                If rc Then
                    ' When the start date is today and no immediate apply took place, the screen
                    ' is left as it is. In every other successful case it is reset to the key
                    ' fields.
                    If mblnTekiyoTody And mblnSokuHanei = False Then
                        '即時反映を行わない 当日分
                    Else
                        Call sub画面初期化(False) ''画面の初期化 = キー項目以外

                        gblnFlgGuidMsg残す = True  '次項目のガイドメッセージを残すフラグ
                        subSetFocus_KeyControl() '処理区分 & キーのフォーカスセット
                    End If

                    ' The special-sale list is reloaded after each successful registration,
                    ' whether or not the screen was reset.
                    Call subMF_Index_Get_BaiNM(Me.txtTenpo.Text, Me.cboTOKUBAI)

                End If
                mblnDoubleAction = False


            ' Runs the same master lookup that subTANTO_Get uses on failure, with the same -14
            ' number, then redraws the panel and refocuses the key fields.
            Case F担当 'F13 担当者チェックバイパス(SPACE or ENTER)
                '------担当者チェック
                mblnChk_Cancel = False '強制中断フラグ

                Call fnc検索ByMasterGet(-14, Nothing)

                Call CntFP.cntsubFP_Disp(1)
                Call subSetFocus_KeyControl() '処理区分 & キーのフォーカスセット

            Case F設定 'F17 設定
                ' On Yes the current item definitions are saved first, so the XML that is read
                ' next contains them. The items are then rebuilt and applied to the screen, and
                ' only the items are reset (True), so the entered rows are kept.
                Dim frm As New frmMT0573_設定
                frm.ShowDialog()

                If frm.DialogResult = DialogResult.Yes Then
                    Call subSaveMyXML() '内容を保存する
                    Call subXml_画面定義_Read() 'XML

                    Call subXml_to_項目Data() 'XML項目Data


                    Call sub画面項目セット処理() 'XMLの項目Dataを画面にセット
                    Call sub画面初期化(True) '項目のみ初期化
                End If

                frm = Nothing

                ' The panel is redrawn and focus returned whatever the dialog result was.
                Call CntFP.cntsubFP_Disp(1)
                Call subSetFocus_KeyControl() '処理区分 & キーのフォーカスセット

            Case Else
        End Select

    End Sub
    '-----------------------------------------------------------------------
    Private Sub subSaveMyXML()
        '-----------------------------------------------------------------------
        Dim fileXML As String = gstrAPL_PATH & C_FILE_MyXML
        ' The second argument False overwrites the file instead of appending to it, and the
        ' system's default encoding is used.
        Dim xwXml As New StreamWriter(fileXML, False, System.Text.Encoding.Default)
        Dim xsSerializer As New XmlSerializer(GetType(frmMT0573.XmlData))

        ' Each of the four key items is flattened into one comma-separated line before the whole
        ' definition object is serialized.
        Me.mXml画面定義.Xml店舗 = fncMake1Line(gudt項目Data(KeyCtrl.店舗))
        Me.mXml画面定義.Xml予約番号 = fncMake1Line(gudt項目Data(KeyCtrl.予約番号))
        Me.mXml画面定義.Xml特売名称 = fncMake1Line(gudt項目Data(KeyCtrl.特売名称))
        Me.mXml画面定義.Xml適用日付 = fncMake1Line(gudt項目Data(KeyCtrl.適用日付))
        Call xsSerializer.Serialize(xwXml, Me.mXml画面定義)

        ' Closing the writer flushes the serialized XML to the file.
        xwXml.Close()
    End Sub

    '-----------------------------------------------------------------------
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)
        '-----------------------------------------------------------------------
        '処理Modeにより画面を設定する

        Select Case enmMode

            ' Each mode sets the form and key-panel colours, the mode label and whether the grid
            ' can be edited.
            Case 処理Mode.新規

                Me.BackColor = gcolB新規
                Me.pnlKey.BackColor = gcolB新規
                lbl処理区分.Text = gstr新規処理

                lbl処理区分.ForeColor = gcolF新規
                lbl処理区分.Text = gstr新規処理

                Me.mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.EditMode ' SetReadOnly False '新規・・編集可能

            Case 処理Mode.変更

                Me.BackColor = gcolB変更
                Me.pnlKey.BackColor = gcolB変更
                lbl処理区分.Text = gstr新規処理

                lbl処理区分.ForeColor = gcolF商品選択
                lbl処理区分.Text = gstr変更処理

                Me.mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.EditMode ' SetReadOnly False '新規・・編集可能

            Case 処理Mode.削除

                Me.BackColor = gcolB削除
                Me.pnlKey.BackColor = gcolB削除
                lbl処理区分.Text = gstr新規処理

                lbl処理区分.ForeColor = gcolF削除
                lbl処理区分.Text = gstr削除処理

                ' Delete mode is the only mode that makes the detail grid read-only.
                Me.mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.ReadOnly ' SetReadOnly True   '表示・・編集不可

            Case 処理Mode.Free

                Me.BackColor = gcolBフリー
                Me.pnlKey.BackColor = gcolBフリー
                lbl処理区分.Text = ""


                ' In Free mode the label is empty and its text colour matches the background.
                lbl処理区分.ForeColor = gcolBフリー
                lbl処理区分.Text = ""

                Me.mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.EditMode ' SetReadOnly False '新規・・編集可能

        End Select
    End Sub

    '---------------------------------------------------------------------------
    'genmMode 処理区分 によって Fキーをセットする
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)
        '---------------------------------------------------------------------------
        mblnFkeyUse(F終了) = False
        ' In every mode exit is disabled while cancel and execute are enabled. New, delete,
        ' search, staff and settings are also disabled, and only import, product selection and
        ' discount vary with the mode below.
        mblnFkeyUse(F中止) = True

        mblnFkeyUse(F新規) = False
        mblnFkeyUse(F削除) = False
        mblnFkeyUse(F値引) = False
        mblnFkeyUse(F検索) = False
        mblnFkeyUse(F実行) = True

        mblnFkeyUse(F担当) = False
        mblnFkeyUse(F設定) = False

        Select Case enmMode
            ' Free is grouped with 新規, so all three editing keys stay enabled.
            Case 処理Mode.新規, 処理Mode.Free
                mblnFkeyUse(F取込HT) = True
                mblnFkeyUse(F商品選択) = True
                mblnFkeyUse(F値引) = True

            Case 処理Mode.変更
                mblnFkeyUse(F取込HT) = False
                mblnFkeyUse(F商品選択) = True
                mblnFkeyUse(F値引) = True

            ' Delete mode disables every key that would change the details.
            Case 処理Mode.削除
                mblnFkeyUse(F取込HT) = False
                mblnFkeyUse(F商品選択) = False
                mblnFkeyUse(F値引) = False
        End Select

        ' Pushes the updated flags to the panel.
        Call subFkey_Function()

    End Sub

    '--------------------------------------------
    ' 担当者のマスターチェック (FrmHeader_board と 同じSubを呼ぶ
    '   フラグのセットのみ追加
    '--------------------------------------------
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        '--------------------------------------------
        Dim intRet As Integer               '0:正常 1:例外発生 2:該当なし
        Dim lngTANTO As Long

        Dim intERRNO As Integer = -14   '----- 設定項目ERRORでいく

        Dim blnRet As Boolean
        Dim strMSG As String

        ' Set at the start and cleared only by subTANTO_OK, so any path that does not succeed
        ' leaves it True.
        mblnERR_On = True


        '-------------テキストボックスを強制的にフォーカスする操作による 値変更時にも 実行される。
        If mblnChk_Cancel = False Then '-----(テキストボックス)入力中KeyPress時のチェック中止フラグ

            '--------------

            lngTANTO = CLng(Me.CntHP.mcntHP_NAME(8))
            ' The staff code is read from header slot 8 and checked against the master together
            ' with the company.
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO
            blnRet = gobjTanto.fncTANTO_Check()

            If blnRet = True Then
                ' With blnCheck False the password is never asked. With True it is asked only when
                ' the master holds a non-zero password.
                If blnCheck = False Then
                    Call subTANTO_OK(lngTANTO)
                Else
                    If gobjTanto.mintPassWord = 0 Then
                        Call subTANTO_OK(lngTANTO)
                    Else

                        ' The password entered in the dialog must equal the master's value,
                        ' otherwise the entry is refused.
                        gobjPassWord.ShowDialog()

                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            Call subTANTO_OK(lngTANTO)
                        Else
                            strMSG = "パスワードが違います。" & mXml画面定義.XmlTANTO & "入力できません"
                            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            mblnERR_On = True
                            intRet = fnc検索ByMasterGet(intERRNO, Nothing)
                        End If
                    End If
                End If

            Else
                ' An unregistered code puts the item label followed by 未登録 into header slot 9,
                ' then runs the master lookup.
                Me.CntHP.mcntHP_NAME(9) = mXml画面定義.XmlTANTO & "未登録"
                mblnERR_On = True
                intRet = fnc検索ByMasterGet(intERRNO, Nothing)

            End If
        End If

        ' The header is redrawn and the check flag cleared on every path, including when the check
        ' was skipped.
        Me.CntHP.mcntHP_Disp()
        mblnChk_Cancel = False '-----(テキストボックス)入力中KeyPress時のチェック中止フラグ

    End Sub

    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        ' Pads the code to five digits, for example 42 becomes "00042". The global staff code and
        ' level are then updated as well.
        Me.CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        Me.CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

    '-----------------------------------------------------------------------
    ' 登録処理 (Fn実行キー)   MT0520 よりの Copy
    '-----------------------------------------------------------------------
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean
        '-----------------------------------------------------------------------

        Dim rtn As Boolean = False
        Dim frmB As frmMT0573_配信
        Dim intTenpo() As Integer
        Dim sMsg As String = ""
        Dim intMax As Integer

        intMax = 0

        '二重に押された場合の削除ロック
        mblnDoubleAction = True '強制中断

        ' The last grid row is not counted as data, so a MaxMRows of 1 means nothing to register.
        ' Later MaxMRows - 1 is passed as the detail count. mblnDoubleAction stays True on this
        ' exit, and the caller clears it.
        If mrsMEISAI.MaxMRows <= 1 Then
            '登録データなし
            CntFP.mcntFPstrMsg = "登録データがありません。"
            CntFP.cntsubFP_Disp(5)
            Return False
        End If

        ' Exit Function returns the function's default value, False.
        If fncCheck_HeddaKeyValue(0) = False Then Exit Function  '必須項目のチェック
        ' A result of zero or more stops registration.
        If fncCheck_RedundantJan(-1) >= 0 Then Return False   '重複チェック

        Dim dtrRet As DialogResult = DialogResult.No
        mblnTekiyoTody = False '当日分売価変更フラグ 初期化
        mblnSokuHanei = False '即時反映フラグ 初期化
        ' Removing the slashes turns text such as yyyy/MM/dd into yyyyMMdd so it can be compared
        ' with today's date.
        If Me.txtSDate.Text.Replace("/", "") = Now.ToString("yyyyMMdd") Then
            '適用開始日が当日日付の場合
            mblnTekiyoTody = True '当日分売価変更フラグON

            ' The answer is kept in dtrRet and used only after the details have been inserted
            ' successfully.
            dtrRet = MessageBox.Show("変更売価の即時反映も同時に行いますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End If


        CntFP.mcntFPstrMsg = "配信する" & mXml画面定義.XmlTENPO & "を選択して下さい。"
        CntFP.cntsubFP_Disp(5)
        ' The dialog starts from the current store and the store table. Any result other than Yes
        ' cancels, and the message is cleared.
        frmB = New frmMT0573_配信
        With frmB
            .mintInTenpo = fncCheck_CInt(Me.txtTenpo.Text)
            .mdtbInTenpo = gdtbTENPO
        End With

        frmB.ShowDialog()
        If frmB.DialogResult <> DialogResult.Yes Then
            frmB = Nothing
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            Return False
        End If

        ' The selected store codes become the array used by every pass below. Their count appears
        ' in the completion message.
        intMax = frmB.mlstSelTenpo.Count
        intTenpo = frmB.mlstSelTenpo.ToArray 'Integer()

        frmB = Nothing


        CntFP.mcntFPstrMsg = "配信" & mXml画面定義.XmlTENPO & "の予約売価変更データ作成中・・・"
        CntFP.cntsubFP_Disp(5)
        ' Stores are processed in passes over intTenpo in a fixed order: name upsert, deletion of
        ' this number's existing rows, then insertion of the details. The first failing pass stops
        ' the sequence and returns False.
        Me.Refresh()

        '各店舗の予約売価変更マスター(発注数字から情報を拾って Inert する
        If fncUpSertTOKUBAI(intTenpo) = False Then
            '失敗
            sMsg = "予約売価変更マスターの更新で失敗しました。 処理を中止します。"

            MessageBox.Show(sMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)

            Return False
        End If

        '各店舗の予約売価変更を削除する  (キーを送って FncDelete_Syori
        If fncDelete対象店舗Data(intTenpo) = False Then
            '失敗
            sMsg = "予約売価変更の更新で失敗しました。 処理を中止します。"

            MessageBox.Show(sMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)

            Return False

        End If

        'heddadataをクラスにセット
        Call subSet_HeddaData()

        '各店舗の予約売価変更にデータを Insert
        gobjBAIHN.mudtM = gudtMeisai
        ' The detail array is handed over together with a count that leaves out the grid's last
        ' row.
        gobjBAIHN.mintM_udt_Max = mrsMEISAI.MaxMRows - 1

        ' The terminal number and program ID are set on the insert object before the insert runs.
        gobjBAIHN.mintTNMTNO = gintIni端末
        gobjBAIHN.mstrPGMID = gstrPGMID

        ' One call inserts the details for all of the selected stores.
        rtn = gobjBAIHN.FncBAIHN_Insert_Syori(intTenpo)

        ' Immediate apply runs only when the start date is today, the user answered Yes to the
        ' earlier question and the details were registered.
        If dtrRet = DialogResult.Yes AndAlso rtn Then
            '即時反映を行う
            mblnSokuHanei = True
            fncExec_即時適用(intTenpo)
        End If

        If rtn Then
            sMsg = "予約番号 : " & Me.txtTOKUBAI.Text & " を  配信" & mXml画面定義.XmlTENPO & _
                   "数 : " & intMax.ToString & "件に登録しました。"
            CntFP.mcntFPstrMsg = sMsg
            CntFP.cntsubFP_Disp(5)

            ' Warns the user when the start date is today but the new prices were not applied
            ' immediately.
            If mblnTekiyoTody And mblnSokuHanei = False Then
                sMsg = "売価の即時反映は行われていません。" & vbCrLf & _
                    "売価変更データ作成のみで、商品マスタの売価は変更はされていません。"
                MessageBox.Show(sMsg, "注意", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Else
            sMsg = "予約番号 : " & Me.txtTOKUBAI.Text & " の登録(削除)に失敗しました。"
            MessageBox.Show(sMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)


        End If

        ' The caller uses this result to decide whether to reset the screen.
        Return rtn
    End Function


    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String

        ' Builds one comma-joined line. Level, initial value, index and tab stop are padded to
        ' four digits, and focus to five. For example, intLevel 3 becomes "0003" and intFocus 12
        ' becomes "00012". strNewSet is left-padded to eight characters.
        Dim s As String = udt項目Data.strName

        s = s & "," & Format(udt項目Data.intLevel, "0000")
        s = s & "," & Format(udt項目Data.intInit, "0000")
        s = s & "," & Format(udt項目Data.intIndex, "0000")
        s = s & "," & Format(udt項目Data.intTabStop, "0000")
        s = s & "," & Format(udt項目Data.intFocus, "00000")
        s = s & "," & udt項目Data.strNewSet.PadLeft(8)
        s = s & "," & udt項目Data.strMemo1
        s = s & "," & udt項目Data.strMemo2

        Return s
    End Function

    ''-----------------------------------------------------------------------
    'mMTEM_BAIHN への 削除処理−
    ''-----------------------------------------------------------------------
    Private Function fncDelete対象店舗Data(ByVal intTenpo() As Integer) As Boolean
        '一件削除する件数を取得しまた削除

        Dim blnFlg As Boolean = True
        ' Starts as True, so an empty store array returns True without touching any data.
        Dim lngDelCnt As Long = 0

        gobjBAIHN.mintKaisya = gintIni会社  ' gintIni会社
        ' Company and special-sale number are set once. Only the store changes from one pass of
        ' the loop to the next.
        gobjBAIHN.mintCd = fncCheck_CInt(Me.txtTOKUBAI.Text) ' 

        Dim intI As Integer, intMax As Integer
        intI = 0 : intMax = intTenpo.Length - 1
        For intI = 0 To intMax
            gobjBAIHN.mintTenpo = intTenpo(intI)

            ' A positive count deletes that store's rows, zero skips the store, and a negative
            ' count is treated as failure. The first failure stops the loop.
            lngDelCnt = gobjBAIHN.FncGetCount
            If 0 < lngDelCnt Then
                blnFlg = gobjBAIHN.FncDelete_Syori
                If Not blnFlg Then Exit For
            ElseIf 0 > lngDelCnt Then
                blnFlg = False
                Exit For
            End If
        Next

        Return blnFlg
    End Function

    '---------------------------------------------------------------
    Public Function fncUpSertTOKUBAI(ByVal intTenpo() As Integer) As Boolean
        '---------------------------------------------------------------
        Dim intI As Integer, intMax As Integer
        ' Because the return value is assigned only inside the loop, an empty store array returns
        ' False.
        intI = 0 : intMax = intTenpo.Length - 1
        For intI = 0 To intMax
            With gobjBaiNM
                .mintKaisya = gintIni会社   '
                .mintTenpo = intTenpo(intI) '
                .mintCd = fncCheck_CInt(Me.txtTOKUBAI.Text)
                .mlngTANTO = glngIni担当者  '

                '----- データセット
                .mudtBAINM(0).mintSTRDATE = fncCheck_CInt(Me.txtSDate.Text)
                .mudtBAINM(0).mstrNM = Me.txtTOKUBAI_NM.Text.TrimEnd
                .mudtBAINM(0).mintTNMTNO = gintIni端末
                .mudtBAINM(0).mstrPGMID = gstrPGMID

            End With

            ' The function's value is the result of the last upsert. The loop stops at the first
            ' False.
            fncUpSertTOKUBAI = gobjBaiNM.fncUpSert() 'AddNew で１件作成

            If Not fncUpSertTOKUBAI Then
                Exit For
            End If
        Next

    End Function

    '-----------------------------------------------------------------------
    '　値引額の設定  [F9]キー
    '-----------------------------------------------------------------------
    Private Sub Set値引額()
        '-----------------------------------------------------------------------
        Dim i As Integer
        Dim cur値引額 As Decimal
        Dim cur値引後売単価 As Decimal
        Dim sMsg As String = ""

        Dim curPrice As Decimal
        Dim int部門CD As Integer      '--部門CD
        Dim int適用開始日 As Integer      '--適用開始日

        Dim strMsg As String
        Dim str金額 As String
        Dim str値引率 As String

        strMsg = ""
        ' Builds the wording for the price basis and a full-width copy of the rate, both used only
        ' in the confirmation message.
        str金額 = IIf(rbn定価.Checked, "[ 定価 ] の ", "[ 売単価 ] の ") ' 
        str値引率 = StrConv(Me.txt値引率.Text, VbStrConv.Wide)

        int適用開始日 = fncCheck_CInt(Me.txtSDate.Text)

        ' The same "no data" guard that fnc実行処理 uses, since the last grid row does not count as
        ' data.
        If mrsMEISAI.MaxMRows <= 1 Then
            '登録データなし
            CntFP.mcntFPstrMsg = "登録データがありません。"
            CntFP.cntsubFP_Disp(5)

            Exit Sub
        Else
            strMsg = "全ての新売価を " & str金額 & str値引率 & "%引き に設定します。" & vbCrLf & _
                     "                    よろしいですか ？"
            If MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If


        ' Processes rows 0 to MaxMRows - 2, leaving out the last grid row.
        For i = 0 To mrsMEISAI.MaxMRows - 2
            '    ---- 対象価格　特売価格　をセット
            If rbn定価.Checked Then
                ' With the 定価 basis the department is also taken from gudtEtc(i + 1), which is
                ' offset by one from the grid row. Only this basis uses the department below.
                curPrice = mrsMEISAI(i, "TEIKA").Value
                int部門CD = gudtEtc(i + 1).intBumon    '--部門CD

            Else
                curPrice = mrsMEISAI(i, "UKIN").Value

            End If

            '---- 切捨て端数処理を対象セルに

            cur値引額 = (curPrice * CDec(Me.txt値引率.Text)) / 100
            ' The discount is price × rate / 100. For example, 298 at 10 gives 29.8, which is
            ' rounded to 0 decimal places using the rounding type in gint値引端数処理, and the rounded
            ' amount is subtracted from 298.
            With gobj共通4Out5In
                .mdecInData = cur値引額
                .mintInType = gint値引端数処理
                .mintInKETA = 0
                .sub4Out5In()
            End With

            cur値引後売単価 = curPrice - gobj共通4Out5In.mdecOutData


            '------ 税抜処理
            If rbn定価.Checked Then
                ' Only the 定価 basis converts the result, and only when 定価 is not already
                ' tax-exclusive. The conversion uses gint端数処理, the department and the start date.
                If gbln定価_税抜 Then
                Else
                    cur値引後売単価 = fncGet税抜額(cur値引後売単価, _
                            gint端数処理, int部門CD, int適用開始日)
                End If
            End If

            mrsMEISAI(i, "NEW_UKIN").Value = cur値引後売単価

            ' The first row that fails the check stops the loop. Rows before it keep their new
            ' prices.
            If fncCell_UKIN(i, cur値引後売単価) = False Then
                '---- チェックエラー時
                sMsg = i.ToString & "行目の 税区分 が不正です。 処理を中止します。 "
                MessageBox.Show(sMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub


            End If
        Next

    End Sub


    '--------------------------------------------------------------------------
    '対象ボタンが押された場合
    '--------------------------------------------------------------------------
    Private Sub btnTaisyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTaisyo.Click
        ' Clears the delete check on every row.
        CheckTaisyo(False)

    End Sub
    '--------------------------------------------------------------------------
    '対象外ボタンが押された場合
    '--------------------------------------------------------------------------
    Private Sub btnTaisyoGai_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnTaisyoGai.Click
        ' Sets the delete check on every row.
        CheckTaisyo(True)

    End Sub

    '--------------------------------------------------------------------------
    Private Sub CheckTaisyo(ByVal blnChk As Boolean)
        '--------------------------------------------------------------------------

        Dim i As Integer
        ' Does nothing when the grid is disabled or has no rows.
        If mrsMEISAI.Enabled = False Then Exit Sub
        '======================================
        If mrsMEISAI.MaxMRows <= 0 Then Exit Sub  'データが無ければ終了

        ' Unlike the discount loop, this covers every row including the last. gudtMeisai(i + 1) is
        ' kept in step with grid row i.
        For i = 0 To mrsMEISAI.MaxMRows - 1
            mrsMEISAI(i, "chkDelete").Value = blnChk
            If blnChk = True Then
                gudtMeisai(i + 1).intchkDelete = enmRowDelete.delete
            Else
                gudtMeisai(i + 1).intchkDelete = enmRowDelete.none
            End If

        Next
    End Sub


End Class
