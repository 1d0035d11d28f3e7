Imports MT0573

''' <summary>Store, reservation number, date.</summary>
Public Class KeyEntryTests
    ''' <summary>
    ''' Formats today plus intDays the way the date box shows it: four-digit year, month and day,
    ''' separated by slashes.
    ''' </summary>
    Private Shared Function Date8(ByVal intDays As Integer) As String
        Return Date.Today.AddDays(intDays).ToString("yyyy/MM/dd")
    End Function

    <Fact>
    Public Sub StoreCodeSearchAndCombo()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                ' Enter focuses the box, sets its text and moves focus on, so the leave validation
                ' runs. Store 102 has no reservations of its own, so the reservation combo ends up
                ' empty.
                Enter(frm.txtTenpo, "102")
                Assert.Equal("駅前店", frm.lblTenpoNM.Text)
                Assert.Empty(frm.cboTOKUBAI.Items)
                ' An unknown store code is not cleared. The name label shows 未登録 instead.
                Enter(frm.txtTenpo, "999")
                Assert.Equal("未登録", frm.lblTenpoNM.Text)

                ' Home on the store box opens a search list. The queued answer selects code 101,
                ' and that reloads the combo with the store's three reservations.
                Answer(Function(f) ChooseInList(f, "101"))
                Key(frm.txtTenpo, Keys.Home)
                Assert.Equal("101", frm.txtTenpo.Text)
                Assert.Equal("本店", frm.lblTenpoNM.Text)
                Assert.Equal(3, frm.cboTOKUBAI.Items.Count)

                ' The width is taken before the drop-down opens and compared after it closes, so
                ' the combo returns to its own width.
                Dim intWidth As Integer = frm.cboTenpo.Width
                ' These calls stand in for a user: open the list, pick index 2 (the third store,
                ' 103), commit the pick, then close. The last step copies the code into txtTenpo.
                Fire(frm.cboTenpo, "OnDropDown")
                frm.cboTenpo.SelectedIndex = 2
                Fire(frm.cboTenpo, "OnSelectionChangeCommitted")
                Fire(frm.cboTenpo, "OnDropDownClosed")
                Assert.Equal("103", frm.txtTenpo.Text)
                Assert.Equal("郊外店", frm.lblTenpoNM.Text)
                Assert.Equal(intWidth, frm.cboTenpo.Width)
            End Sub)
    End Sub

    <Fact>
    Public Sub ReservationNumberShowsNameAndLoadsDetails()
        Run(Sub()
                ' A reservation numbered 7 is added for store 102 only. The search below must list
                ' just store 101's numbers 1, 2 and 3 and leave it out.
                Sql("INSERT INTO bainm (kaisya, tenpo, cd, nm, strdate) VALUES (1, 102, 7, '他店', 20261201)")
                Dim frm As frmMT0573 = OpenMain()
                ' Number 9 does not exist, so leaving the box fills in neither name nor date.
                Enter(frm.txtTOKUBAI, "9")
                Assert.Equal("", frm.txtTOKUBAI_NM.Text)
                Assert.Equal("", frm.txtSDate.Text)

                Dim lstListed As New List(Of String)
                ' The answer first copies every code the list dialog shows, then picks 1. This way
                ' the test sees exactly what was offered.
                Answer(Function(f)
                           lstListed.AddRange(f.Controls.OfType(Of ListView).First.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                           Return ChooseInList(f, "1")
                       End Function)
                Key(frm.txtTOKUBAI, Keys.Home)
                Assert.Equal({"1", "2", "3"}, lstListed)
                Assert.Equal("1", frm.txtTOKUBAI.Text)
                Assert.Equal("年末セール", frm.txtTOKUBAI_NM.Text)
                ' Picking reservation 1 fills its name and its date, which is ten days after
                ' today.
                Assert.Equal(Date8(10), frm.txtSDate.Text)

                ' Enter on the number loads the stored slip. The mode becomes 変更, the number box
                ' is locked, and its two detail rows come with a blank row, three in all. F12 is
                ' enabled.
                Key(frm.txtTOKUBAI, Keys.Enter)
                Assert.Equal("変更", frm.lbl処理区分.Text)
                Assert.False(frm.txtTOKUBAI.Enabled)
                Assert.Equal(3, frm.mrsMEISAI.MaxMRows)
                Assert.Equal("お茶 500ml", frm.mrsMEISAI(0, "JAN_NM").Value)
                Assert.Equal("東西食品", frm.mrsMEISAI(0, "MAKERNM").Value)
                Assert.Equal("TS-01", frm.mrsMEISAI(1, "HINBAN").Value)
                Assert.Equal("レッド", frm.mrsMEISAI(1, "COLORNM").Value)
                Assert.Equal("M", frm.mrsMEISAI(1, "SIZENM").Value)
                Assert.Equal(1500D, frm.mrsMEISAI(1, "NEW_UKIN").Value)
                Assert.True(frm.mrsMEISAI.Enabled)
                Assert.True(frm.CntFP.mcntFPintF_FUNC(12))
            End Sub)
    End Sub

    <Fact>
    Public Sub DateCompletedCheckedAndStartsNewSlip()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                Enter(frm.txtTOKUBAI, "5")
                Enter(frm.txtTOKUBAI_NM, "テスト")
                ' 1340 read as month and day has month 13, so the date is rejected. No grid rows
                ' are created.
                frm.txtSDate.Text = "1340"
                Key(frm.txtSDate, Keys.Enter)
                Assert.Equal({"適用日付が正しくありません。"}, Messages)
                Assert.Equal(0, frm.mrsMEISAI.MaxMRows)

                ' Home on the date box opens a picker. Right moves it one day and Return accepts,
                ' so the box gets tomorrow's date.
                Answer(Function(f)
                           Fire(f, "OnKeyDown", New KeyEventArgs(Keys.Right))
                           Fire(f, "OnKeyDown", New KeyEventArgs(Keys.Return))
                           Return True
                       End Function)
                Key(frm.txtSDate, Keys.Home)
                Assert.Equal(Date8(1), frm.txtSDate.Text)

                ' Only month and day are typed. The year is filled in and the value is reformatted
                ' to the full slashed form.
                frm.txtSDate.Text = Date.Today.AddDays(5).ToString("MMdd")
                Key(frm.txtSDate, Keys.Enter)
                Assert.Equal(Date8(5), frm.txtSDate.Text)
                ' A date that passes checking for an unused number starts a new slip. The mode is
                ' 新規, there is one row marked * as the input row, and the store box is locked.
                Assert.Equal("新規", frm.lbl処理区分.Text)
                Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
                Assert.Equal("*", frm.mrsMEISAI.RowHeaders(0, 0).Caption)
                Assert.False(frm.txtTenpo.Enabled)
            End Sub)
    End Sub

    ''' <summary>
    ''' Slip 2 has a past date and slip 3 has already run. Both still show their rows, but the grid,
    ''' the target button, F12 and F7 are all disabled.
    ''' </summary>
    <Theory>
    <InlineData("2", "過去適用日のデータは編集できません。" & vbNewLine & "適用日を本日以降に設定すると編集が可能になります。")>
    <InlineData("3", "この売価変更データは実行済みです。編集はできません。")>
    Public Sub PastOrExecutedSlipIsLocked(ByVal strNo As String, ByVal strMsg As String)
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                Enter(frm.txtTOKUBAI, strNo)
                Key(frm.txtTOKUBAI, Keys.Enter)
                Assert.Equal({strMsg}, Messages)
                Assert.True(frm.mrsMEISAI.MaxMRows > 1)
                Assert.False(frm.mrsMEISAI.Enabled)
                Assert.False(frm.btnTaisyo.Enabled)
                Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
                Assert.False(frm.CntFP.mcntFPintF_FUNC(7))
            End Sub)
    End Sub

    ''' <summary>
    ''' Moving executed slip 3 to tomorrow unlocks its grid. F12 is then pressed right after typing
    ''' today's short date, without Enter. The date is still completed and checked at F12, so the
    ''' rerun is refused and the grid locks again.
    ''' </summary>
    <Fact>
    Public Sub ExecutedSlip_TodayTypedShortAtF12_IsNotRunAgain()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                Enter(frm.txtTOKUBAI, "3")
                Key(frm.txtTOKUBAI, Keys.Enter)
                frm.txtSDate.Text = Date8(1)
                Key(frm.txtSDate, Keys.Enter)
                Assert.True(frm.mrsMEISAI.Enabled)
                frm.txtSDate.Text = Date.Today.ToString("MMdd")
                Key(frm, Keys.F12)
                Assert.Equal("この売価変更データは実行済みです。再実行はできません。", Messages.Last)
                Assert.False(frm.mrsMEISAI.Enabled)
            End Sub)
    End Sub
End Class
