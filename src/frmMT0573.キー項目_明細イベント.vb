' Handles the header key fields (store, reservation code, sale name, apply date) and the mrsMEISAI
' detail grid on this form. Store and code entry refresh the sale display and the sale-name combo.
' Enter on the date checks the header fields. fncGetDenpCount then decides between a new entry and
' loading an existing voucher in change mode, and chkTekiyouSumi locks editing through
' EnabledHist. Both of those methods write the company, store and code into the shared gobjBAIHN
' before querying it. Grid handlers set the footer guide text, open the product picker and check
' cells through fncCheckSet_MrsValue.
Imports cntFkeyPanel
Imports cls共通処理

Partial Public Class frmMT0573
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "
    ''↓↓2010/03/18 副店工事 Sta------------------------------------------------------------
    ''↑↑2010/03/18 Fin---------------------------------------------------------------------
#End Region

#Region "メンバー"

#End Region

#Region "変数宣言"

    ''' <summary>
    ''' Set True by subInit_KeyControl and subSetFocus_KeyControl while they fill or focus the key
    ''' controls from code, and set back to False when they finish; txtTOKUBAI_KeyDown also clears
    ''' it after Enter or Tab.
    ''' </summary>
    Dim mblnChk_Cancel As Boolean               ' TEST中処理中断フラグ

    ''' <summary>
    ''' Read and cleared by mrsMEISAI_EnterEdit, so it redirects the active cell to NEW_DKIN for one
    ''' edit only.
    ''' </summary>
    Dim mblnNextMRow As Boolean                 'Trueの場合exit phaceで次の行の特売原単価NEW_DKINへActiveCellとする
    '↓2014/02/19 ADD BEGIN
    Dim mintMouseX As Integer                   ' マウスのX座標
    '↑2014/02/19 ADD END

#End Region

    ''' <summary>
    ''' Home opens the master search and copies the chosen code into txtTOKUBAI (-1 means nothing
    ''' was chosen); the sale display is refreshed either way. Enter or Tab loads an existing
    ''' voucher, but only while the grid is still empty.
    ''' </summary>
    Private Sub txtTOKUBAI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTOKUBAI.KeyDown
        Dim lng処理Ret As Long
        Dim int最大伝票数 As Integer
        '-----------------------------------------
        If e.KeyCode = Keys.[Home] Then
            lng処理Ret = fnc検索ByMasterGet(gESMaster.TENBETU, txtTOKUBAI_NM)
            If -1 < lng処理Ret Then
                ' Return Cd Setting!
                txtTOKUBAI.Text = lng処理Ret.ToString
            End If
            ''↓↓2010/03/18 副店工事 Sta--------------------------------------------
            Call fncGetDsp_TOKUBAI()
            ''↑↑2010/03/18 Fin-------------------------------------------------------
        Else
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
                ' Skipping the load when rows already exist keeps a reload from overwriting lines
                ' the user has entered.
                If mrsMEISAI.MaxMRows = 0 Then
                    int最大伝票数 = fncGetDenpCount()
                    ' -1 means fncGetDenpCount has already shown its error, and 0 means nothing is
                    ' stored yet, so both cases leave the screen as it is.
                    Select Case int最大伝票数
                        Case -1
                        Case 0
                        Case Else
                            ' AndAlso keeps the display and the change-mode switch from running
                            ' unless the read succeeded and returned at least one row.
                            If fncGet_1伝票(gintReadMax) AndAlso 0 < gintReadMax Then
                                genmMode = 処理Mode.変更
                                Call sub処理区分画面設定(genmMode)
                                Call sub表示_1伝票()
                                Call chkTekiyouSumi(1)
                            End If
                    End Select
                    mblnChk_Cancel = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Home shows the calendar and every other key except Enter is ignored, so Tab leaves the date
    ''' unchecked here. fcCheckDate returns an empty string for text that is not a valid date.
    ''' </summary>
    Private Sub txtSDATE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate.KeyDown
        Dim strMsg As String = ""
        Dim int最大伝票数 As Integer
        Dim intLoopCNT As Integer
        If e.KeyCode = Keys.[Home] Then
            subShowCalendar(sender)
            Exit Sub
        ElseIf e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If
        If "" = fcCheckDate(txtSDate.Text) Then
            strMsg = "適用日付が正しくありません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Passing KeyCtrl.適用日付 skips the empty-date message, because the date was already validated above.
        If fncCheck_HeddaKeyValue(KeyCtrl.適用日付) = False Then Exit Sub
        ' When the grid already has rows, only the apply date is being changed. EnabledHist(True)
        ' first unlocks the screen, and chkTekiyouSumi can then lock it again.
        If 0 < mrsMEISAI.MaxMRows Then
            EnabledHist(True)
            If chkTekiyouSumi(1) = True Then
                ' Every detail entry from index 0 up to the upper bound gets the new date as an
                ' 8-digit yyyyMMdd integer, with the slashes removed.
                For intLoopCNT = 0 To gudtMeisai.GetUpperBound(0)
                    gudtMeisai(intLoopCNT).intSTRDATE = CInt(fcCheckDate(txtSDate.Text).Replace("/", ""))
                Next
                Call sub表示MrsGrid(mrsMEISAI.MaxMRows - 1, 1)
            End If
            mrsMEISAI.Focus()
            ' Marking the key handled stops the text box from processing the Enter any further
            ' once focus has moved to the grid.
            e.Handled = True
            Exit Sub
        End If
        int最大伝票数 = fncGetDenpCount()
        Select Case int最大伝票数
            Case -1     '既存で読めない場合
                Exit Sub
            ' New entry: one blank row marked "*" is created if none exists. The store and code
            ' fields are disabled so the key cannot change under the new data.
            Case 0      '新規の処理
                If mrsMEISAI.MaxMRows = 0 Then
                    mrsMEISAI.MaxMRows = 1
                    mrsMEISAI.RowHeaders(0, 0, 0).Caption = "*"
                End If
                txtTenpo.Enabled = False
                cboTenpo.Enabled = False
                txtTOKUBAI.Enabled = False
                cboTOKUBAI.Enabled = False
                genmMode = 処理Mode.新規
                Call sub処理区分画面設定(genmMode)
                Call sub処理区分Fkey設定(genmMode)
                Me.ActiveControl = mrsMEISAI
            ' Existing data: the same key fields are locked and change mode is set. chkTekiyouSumi
            ' runs even when the read returned no rows.
            Case Else     '既存・削除データの表示
                txtTenpo.Enabled = False
                cboTenpo.Enabled = False
                txtTOKUBAI.Enabled = False
                cboTOKUBAI.Enabled = False
                genmMode = 処理Mode.変更
                Call sub処理区分画面設定(genmMode)
                If fncGet_1伝票(gintReadMax) AndAlso 0 < gintReadMax Then
                    Call sub表示_1伝票()
                End If
                Call chkTekiyouSumi(1)
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when the data may be edited. The apply date and today's date are both yyyyMMdd
    ''' integers, so numeric order matches date order. A past date always locks. Today's date locks
    ''' only if gobjBAIHN finds history rows for this company, store, code and date. A future date
    ''' returns True and changes nothing. intMode 1 picks the editing wording and 2 picks the run
    ''' wording.
    ''' </summary>
    Private Function chkTekiyouSumi(ByVal intMode As Integer) As Boolean
        Dim strMsg As String = ""
        Dim blnRet As Boolean
        ' Expects txtSDate to hold a date that fcCheckDate accepts, because CInt is applied to its
        ' result.
        Dim intSDate As Integer = CInt(fcCheckDate(txtSDate.Text).Replace("/", ""))
        chkTekiyouSumi = True
        If intSDate < CInt(Now.ToString("yyyyMMdd")) Then
            EnabledHist(False)
            Select Case intMode
                Case 1
                    strMsg = "過去適用日のデータは編集できません。" & vbNewLine & "適用日を本日以降に設定すると編集が可能になります。"
                Case 2
                    strMsg = "過去適用日のデータは実行"
                Case Else
            End Select
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            chkTekiyouSumi = False
        ElseIf intSDate = CInt(Now.ToString("yyyyMMdd")) Then
            With gobjBAIHN
                .mintKaisya = gintIni会社
                .mintTenpo = fncCheck_CInt(txtTenpo.Text)
                .mintCd = fncCheck_CInt(txtTOKUBAI.Text)
                .mintStartDate = intSDate
            End With
            blnRet = gobjBAIHN.FncData_Get_Hist()
            ' The lock decision depends only on the history row count that FncData_Get_Hist leaves
            ' in mintM_Raed_Max.
            If 0 < gobjBAIHN.mintM_Raed_Max Then  'データ有り
                EnabledHist(False)
                Select Case intMode
                    Case 1
                        strMsg = "この売価変更データは実行済みです。編集はできません。"
                    Case 2
                        strMsg = "この売価変更データは実行済みです。再実行はできません。"
                    Case Else
                End Select
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                chkTekiyouSumi = False
            End If
        End If
    End Function

    ''' <summary>
    ''' The four function-key flags are set before subFkey_Function, so the key panel is redrawn
    ''' with the new enabled state.
    ''' </summary>
    Private Sub EnabledHist(ByVal blnE As Boolean)
        mrsMEISAI.Enabled = blnE
        mblnFkeyUse(F取込HT) = blnE
        mblnFkeyUse(F商品選択) = blnE
        mblnFkeyUse(F値引) = blnE
        mblnFkeyUse(F実行) = blnE
        Call subFkey_Function()
        ''↓↓2010/03/18 副店工事 Sta--------------------------------------------
        btnTaisyo.Enabled = blnE
        btnTaisyoGai.Enabled = blnE
        ''↑↑2010/03/18 Fin---------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Looks up the store name for the typed code, then refreshes the sale display and refills
    ''' cboTOKUBAI with that store's sale names.
    ''' </summary>
    Private Sub txtTenpo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.Validated
        lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()
        Call fncGetDsp_TOKUBAI()
        Call subMF_Index_Get_BaiNM(txtTenpo.Text, cboTOKUBAI)
    End Sub

    Private Sub txtTOKUBAI_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTOKUBAI.Validated
        Call fncGetDsp_TOKUBAI()
    End Sub

    ''' <summary>
    ''' Returns FncGetCount for the current company, store and code. A negative result shows a
    ''' message and becomes -1. Callers read -1 as stop, 0 as new and a positive count as existing
    ''' data.
    ''' </summary>
    Private Function fncGetDenpCount() As Integer
        Dim int処理Ret As Integer
        Dim strMsg As String = ""
        With gobjBAIHN
            .mintKaisya = gintIni会社
            .mintTenpo = fncCheck_CInt(txtTenpo.Text)
            .mintCd = fncCheck_CInt(txtTOKUBAI.Text)
        End With
        int処理Ret = gobjBAIHN.FncGetCount
        If 0 > int処理Ret Then
            strMsg = "予約番号のチェック エラー。"
        End If
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return -1
        End If
        Return int処理Ret
    End Function
    ''' <summary>
    ''' Checks the key controls in KeyCtrl order from 店舗 to 適用日付 and stops at the first empty one.
    ''' For example, with a store entered and the code blank, it shows the 予約番号 message, focuses
    ''' that control and returns False. It then confirms that the store exists in gdtbTENPO.
    ''' </summary>
    Private Function fncCheck_HeddaKeyValue(Optional ByVal intNoCheck As Integer = 0) As Boolean
        Dim intBetu As Integer
        Dim strMsg As String = ""
        For intBetu = KeyCtrl.店舗 To KeyCtrl.適用日付
            If mctrlKey(intBetu).Text = "" Then
                Select Case intBetu
                    Case KeyCtrl.店舗
                        strMsg = mXml画面定義.XmlTENPO & "番号の入力がありません"
                    Case KeyCtrl.予約番号
                        strMsg = "予約番号の入力がありません"
                    Case KeyCtrl.特売名称
                        strMsg = "特売名称の入力がありません"
                    Case KeyCtrl.適用日付
                        If intNoCheck <> KeyCtrl.適用日付 Then
                            strMsg = "適用日付の入力がありません"
                        End If
                End Select
                ' Leaving the loop here keeps intBetu on the empty control, so the focus call
                ' below lands on it.
                Exit For
            End If
        Next

        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(intBetu).Focus()
            Return False
        End If
        ' CInt is reached only once the store text is non-empty. fncGetNM_MyTable returns "未登録"
        ' for a code that is not in the table.
        If "未登録" = fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) Then
            strMsg = mXml画面定義.XmlTENPO & "番号の登録がありません"
            intBetu = KeyCtrl.店舗
        End If
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(intBetu).Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Resets a key control when bln初期化 is True or when that item's intInit is above 0. A default
    ''' store of 99999 leaves the store blank. The date is set to today only when strNewSet is a
    ''' non-zero number. Other fields copy strNewSet.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        Dim intNo As Integer
        For intNo = KeyCtrl.店舗 To KeyCtrl.適用日付
            If 0 < gudt項目Data(intNo).intInit Or bln初期化 Then
                mblnChk_Cancel = True
                Select Case intNo
                    Case KeyCtrl.店舗
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(intNo).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(intNo).Text = ""
                            lblTenpoNM.Text = ""
                        End If
                    Case KeyCtrl.適用日付
                        ' A non-blank strNewSet must be numeric here because CInt is applied to
                        ' it.
                        If Trim(gudt項目Data(intNo).strNewSet) <> "" AndAlso 0 <> CInt(gudt項目Data(intNo).strNewSet) Then
                            mctrlKey(intNo).Text = Format(Today, "yyyy/MM/dd")
                        Else
                            mctrlKey(intNo).Text = ""
                        End If
                    Case Else
                        mctrlKey(intNo).Text = gudt項目Data(intNo).strNewSet
                End Select
            End If
        Next
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Focuses the first key control whose intFocus is above 0, or the reservation number if none
    ''' is marked.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()
        Dim intNo As Integer
        mblnChk_Cancel = True
        For intNo = KeyCtrl.店舗 To KeyCtrl.適用日付
            If 0 < gudt項目Data(intNo).intFocus Then
                mctrlKey(intNo).Focus()
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next
        mctrlKey(KeyCtrl.予約番号).Focus()
        mblnChk_Cancel = False
    End Sub
    Private Sub HeddaControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate.GotFocus, txtTenpo.GotFocus, txtTOKUBAI.GotFocus, txtTOKUBAI_NM.GotFocus
        ' When the keep-message flag is set, it is cleared and this one focus change leaves the
        ' current guide text in place.
        If gblnFlgGuidMsg残す Then gblnFlgGuidMsg残す = False : Exit Sub
        ' Each header control's Tag must hold a numeric index into gudt項目Data; strMemo1 of that
        ' item becomes the footer guide text.
        Dim intItemNO As Integer = CInt(CType(sender, Control).Tag)
        CntFP.mcntFPstrMsg = gudt項目Data(intItemNO).strMemo1
        Call CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub rbn_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbn定価.KeyDown, rbn売単価.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves to the next control in tab order, wrapping at the end, so the radio
            ' buttons behave like the other input fields.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub
    Private Sub txt値引率_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt値引率.Enter
        Me.CntFP.mcntFPstrMsg = "値引率を設定して下さい。一括値引操作で適用されます。"
        Call Me.CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txt値引率_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt値引率.MouseClick
        ' Selecting all on click lets a new rate replace the old one when the user types.
        Call Me.txt値引率.SelectAll()
    End Sub

    Private Sub rbn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbn定価.Enter, rbn売単価.Enter
        Me.CntFP.mcntFPstrMsg = "値引計算の対象を選択して下さい。一括値引操作で適用されます。"
        Call Me.CntFP.cntsubFP_Disp(5)
    End Sub

    ''' <summary>
    ''' Home runs the store search. A chosen code replaces txtTenpo, and a cancel recomputes the
    ''' name from the current text. The label is refreshed on every key press.
    ''' </summary>
    Private Sub txtTenpo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenpo.KeyDown
        Dim lng処理Ret As Long                  ' 処理Ret
        If e.KeyCode = Keys.[Home] Then
            lng処理Ret = fnc検索ByMasterGet(gESMaster.Tenpo, lblTenpoNM)
            If -1 < lng処理Ret Then
                txtTenpo.Text = lng処理Ret.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
            Call fncGetDsp_TOKUBAI()
            Call subMF_Index_Get_BaiNM(txtTenpo.Text, cboTOKUBAI)
        End If
        lblTenpoNM.Refresh()
    End Sub
    ''' <summary>
    ''' Also runs from the store label click, but only while the store field is enabled, so it is
    ''' inert after the key is locked. Focus moves on to the code field after a selection and stays
    ''' on the store after a cancel.
    ''' </summary>
    Private Sub txtTenpo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.DoubleClick, lblTenpoCD.Click
        Dim lng処理Ret As Long                  ' 処理Ret
        If txtTenpo.Enabled = True Then
            lng処理Ret = fnc検索ByMasterGet(gESMaster.Tenpo, lblTenpoNM)
            If -1 < lng処理Ret Then
                txtTenpo.Text = lng処理Ret.ToString
                txtTOKUBAI.Focus()
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
                txtTenpo.Focus()
            End If
            lblTenpoNM.Refresh()
            Call fncGetDsp_TOKUBAI()
            Call subMF_Index_Get_BaiNM(txtTenpo.Text, cboTOKUBAI)
        End If
    End Sub
    ''' <summary>
    ''' Works like the Home key in txtTOKUBAI_KeyDown, but only while the code field is enabled.
    ''' </summary>
    Private Sub txtTOKUBAI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTOKUBAI.DoubleClick, lbl特売CD.Click
        Dim lng処理Ret As Long                 ' 処理Ret
        If txtTOKUBAI.Enabled = True Then
            lng処理Ret = fnc検索ByMasterGet(gESMaster.TENBETU, txtTOKUBAI_NM)
            If -1 < lng処理Ret Then
                ' Return Cd Setting!
                txtTOKUBAI.Text = lng処理Ret.ToString
            End If
            Call fncGetDsp_TOKUBAI()
        End If
    End Sub

    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        ' Widens the combo over the name label while it is open; DropDownClosed subtracts the same
        ' width to restore it.
        cboTenpo.Width += lblTenpoNM.Width
    End Sub

    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        cboTenpo.Width -= lblTenpoNM.Width
        Me.txtTOKUBAI.Focus()
    End Sub

    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.SelectionChangeCommitted
        ' SelectedIndex is used directly as a row number in gdtbTENPO, so the combo items must be
        ' in the same order as that table's rows.
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex)("CD").ToString
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex)("NM").ToString

        fncGetDsp_TOKUBAI()
        Call subMF_Index_Get_BaiNM(txtTenpo.Text, cboTOKUBAI)
        Me.txtTOKUBAI.Focus()
    End Sub

    Private Sub cboTOKUBAI_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTOKUBAI.DropDown
        cboTOKUBAI.Width += Me.txtTOKUBAI_NM.Width
    End Sub

    Private Sub cboTOKUBAI_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTOKUBAI.DropDownClosed
        cboTOKUBAI.Width -= Me.txtTOKUBAI_NM.Width
        Me.txtTOKUBAI_NM.Focus()
    End Sub

    Private Sub cboTOKUBAI_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTOKUBAI.SelectionChangeCommitted
        ' As for the store, SelectedIndex must match the row order of gdtbBAINM, which
        ' subMF_Index_Get_BaiNM fills for the current store.
        txtTOKUBAI.Text = gdtbBAINM.Rows(cboTOKUBAI.SelectedIndex)("CD").ToString
        Call fncGetDsp_TOKUBAI()
        Me.txtTOKUBAI_NM.Focus()
    End Sub

    Private Sub txtDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate.DoubleClick, lblSDate.Click
        subShowCalendar(txtSDate)
        If My.Forms.mFrmMCalender.mblnOutFlag Then
        End If
    End Sub
    ''' <summary>
    ''' A Click toggles chkDelete between 0 and 1 on the active row and copies the state into
    ''' gudtMeisai. That array is offset by one from grid rows, so grid row 0 maps to gudtMeisai(1).
    ''' </summary>
    Private Sub mrsMEISAI_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) _
                                Handles mrsMEISAI.CellNotify
        Dim intRow As Integer = mrsMEISAI.ActiveMRowIndex
        Select Case e.Name
            Case GrapeCity.Win.ElTabelle.CellNotifyEvents.ValueChanged
            Case GrapeCity.Win.ElTabelle.CellNotifyEvents.Click
                If CInt(mrsMEISAI(intRow, "chkDelete").Value) = 0 Then
                    mrsMEISAI(intRow, "chkDelete").Value = 1
                    gudtMeisai(intRow + 1).intchkDelete = enmRowDelete.delete
                Else
                    mrsMEISAI(intRow, "chkDelete").Value = 0
                    gudtMeisai(intRow + 1).intchkDelete = enmRowDelete.none
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Applies the one-time NEW_DKIN redirect, then shows a guide message for the active column.
    ''' Once the grid has more than one row, F取込HT is switched off, and the key panel is redrawn
    ''' only on that change.
    ''' </summary>
    Private Sub mrsMEISAI_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles mrsMEISAI.EnterEdit
        If mblnNextMRow = True Then
            mblnNextMRow = False
            mrsMEISAI.ActiveCellKey = "NEW_DKIN"
        End If
        Select Case mrsMEISAI.ActiveCellKey
            Case "JAN"
                CntFP.mcntFPstrMsg = mXml画面定義.XmlSYOHN & "コードを入力してください"

            Case "NEW_DKIN"
                CntFP.mcntFPstrMsg = "特売の原単価を確認、入力してください"

            Case "NEW_UKIN"
                CntFP.mcntFPstrMsg = "特売の売単価を確認、入力してください"

            Case "chkDelete"
                CntFP.mcntFPstrMsg = "この" & mXml画面定義.XmlSYOHN & "を除く場合、チェックしてください"

            Case "NEW_CLASS"
                CntFP.mcntFPstrMsg = "クラスを確認、入力してください"

        End Select
        Call CntFP.cntsubFP_Disp(5)
        If mblnFkeyUse(F取込HT) = True AndAlso 1 < mrsMEISAI.MaxMRows Then
            mblnFkeyUse(F取込HT) = False
            Call subFkey_Function()
        End If

    End Sub
    Private Sub mrsMEISAI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mrsMEISAI.KeyDown
        Dim intRow As Integer = mrsMEISAI.ActiveMRowIndex
        ' A negative row index means there is no active row, so every key falls through to the
        ' exit.
        If intRow < 0 Then GoTo mrsMEISAI_KeyDown_EXIT
        Select Case e.KeyCode
            Case Keys.Left
            Case Keys.Right
            Case Keys.Up
            Case Keys.Down
            Case Keys.Home

                ' Home on the JAN column opens the single-select product picker for this company
                ' and store, with the same price basis that is selected on this form. The first
                ' returned product code fills the cell and the cursor moves to NEW_DKIN.
                If mrsMEISAI.ActiveCellKey = "JAN" Then
                    Dim frmSyohnSelect As frmMT2_SYOHN_SELECT.mFrmMT2_SYOHN_SELECT = New frmMT2_SYOHN_SELECT.mFrmMT2_SYOHN_SELECT
                    With frmSyohnSelect
                        .CommDB = gobjCommDB
                        .mintInKaisya = gintIni会社
                        .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                        .mblnMultiSelect = False
                        .mbln初期表示 = False

                        .rbn定価.Checked = rbn定価.Checked
                        .rbn売単価.Checked = rbn売単価.Checked
                    End With
                    frmSyohnSelect.ShowDialog()
                    Me.Refresh()
                    If frmSyohnSelect.mblnOutFlag Then
                        mrsMEISAI.ActiveCell.Text = frmSyohnSelect.mudtOutSYOHN(0).lngCD.ToString
                        mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                        ' Marking the key handled keeps the grid from also applying its own Home
                        ' movement.
                        e.Handled = True
                    End If
                End If
        End Select
mrsMEISAI_KeyDown_EXIT:
    End Sub
    Private Sub mrsMEISAI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.DoubleClick
        ' Opens the same picker only when the double-click falls strictly between the JAN column's
        ' left and right X bounds, so double-clicks elsewhere on the grid do nothing.
        If (0 < mrsMEISAI.MaxMRows AndAlso mrsMEISAI.ActiveCellKey = "JAN") _
                And (mintPosX1_mrsJAN < mintMouseX And mintMouseX < mintPosX2_mrsJAN) Then
            'Jan表示範囲内でダブルクリックＯＫ
            Dim frmSyohnSelect As frmMT2_SYOHN_SELECT.mFrmMT2_SYOHN_SELECT = New frmMT2_SYOHN_SELECT.mFrmMT2_SYOHN_SELECT
            With frmSyohnSelect
                .CommDB = gobjCommDB
                .mintInKaisya = gintIni会社
                .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                .mblnMultiSelect = False
                .mbln初期表示 = False
                .rbn定価.Checked = rbn定価.Checked
                .rbn売単価.Checked = rbn売単価.Checked
            End With
            frmSyohnSelect.ShowDialog()
            Me.Refresh()
            If frmSyohnSelect.mblnOutFlag Then
                mrsMEISAI.ActiveCell.Text = frmSyohnSelect.mudtOutSYOHN(0).lngCD.ToString
                mrsMEISAI.ActiveCellKey = "NEW_DKIN"
            End If
        End If
    End Sub
    Private Sub mrsMEISAI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.Click

    End Sub
    Private Sub mrsMEISAI_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles mrsMEISAI.LeaveCell
        If fncCheckSet_MrsValue(sender) = True Then
        Else
            ' Cancelling keeps the cursor in the cell whose value failed fncCheckSet_MrsValue.
            e.Cancel = True
        End If
    End Sub

    Private Sub mrsMEISAI_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.Validated
        ' Checks the active cell again when focus leaves the grid, and returns focus to the grid
        ' if the value fails.
        If 0 <= mrsMEISAI.ActiveMRowIndex AndAlso Not fncCheckSet_MrsValue(sender) Then
            mrsMEISAI.Focus()
        End If

    End Sub


End Class
