Imports MT0573

''' <summary>F12 register for chosen stores, with immediate apply.</summary>
Public Class RegisterTests
    ''' <summary>Checks those stores in the store dialog and presses 実行.</summary>
    Private Shared Function ChooseStores(ByVal f As Form, ByVal ParamArray intStores() As Integer) As Boolean
        ' Each list item begins, after trimming, with the store code before the first space.
        ' Exactly the stores passed in are checked and all others are unchecked, so earlier state
        ' does not matter.
        Dim clb As CheckedListBox = f.Controls.OfType(Of CheckedListBox).First
        For i As Integer = 0 To clb.Items.Count - 1
            clb.SetItemChecked(i, intStores.Contains(CInt(CStr(clb.Items(i)).Trim.Split(" "c)(0))))
        Next
        Return ClickButton(f, "実行")
    End Function

    ''' <summary>
    ''' Every column goes through CDec and "0". The integer date prints as plain digits and prices
    ''' print without decimals, for example "1 &lt;JAN&gt; 120 128 &lt;date&gt;".
    ''' </summary>
    Private Shared Function Details(ByVal intStore As Integer, ByVal intNo As Integer) As List(Of String)
        Return Sql("SELECT gyo, jan, ukin, befor_ukin, strdate FROM baihn WHERE kaisya = 1 AND tenpo = @p0 AND cd = @p1 ORDER BY gyo", intStore, intNo) _
               .Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) CDec(v).ToString("0")))).ToList
    End Function

    <Fact>
    Public Sub F12_RegistersForChosenStores()
        Run(Sub()
                ' As the asserts show, this new slip registers as number 5, named テスト売変, dated
                ' five days ahead.
                Dim frm As frmMT0573 = GridTests.NewSlip()
                GridTests.TypeCell(frm, 0, "JAN", GridTests.JAN_TEA)
                GridTests.TypeCell(frm, 0, "NEW_UKIN", "120")
                GridTests.TypeCell(frm, 1, "JAN", GridTests.JAN_SHIRT)
                ' The store dialog is answered with stores 101 and 102 checked and 実行 pressed.
                Answer(Function(f) ChooseStores(f, 101, 102))
                Key(frm, Keys.F12)
                Assert.Equal("予約番号 : 5 を  配信店舗数 : 2件に登録しました。", frm.CntFP.mcntFPstrMsg)
                Dim strDate As String = Date.Today.AddDays(5).ToString("yyyyMMdd")
                Assert.Equal({"101 テスト売変 " & strDate, "102 テスト売変 " & strDate},
                             Sql("SELECT tenpo, nm, strdate FROM bainm WHERE cd = 5 ORDER BY tenpo").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
                For Each intStore As Integer In {101, 102}
                    ' Both stores get the same two rows. The tea row holds new price 120 over 128.
                    ' The shirt, given no new price, is stored with 0 over 1800.
                    Assert.Equal({"1 " & GridTests.JAN_TEA & " 120 128 " & strDate, "2 " & GridTests.JAN_SHIRT & " 0 1800 " & strDate}, Details(intStore, 5))
                Next
                ' After a successful register the form returns to key entry: the grid is empty and
                ' the number box is open again.
                Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
                Assert.True(frm.txtTOKUBAI.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub StoreDialogCancelled_WritesNothing()
        Run(Sub()
                Dim frm As frmMT0573 = GridTests.NewSlip()
                GridTests.TypeCell(frm, 0, "JAN", GridTests.JAN_TEA)
                ' Pressing 中止 in the store dialog writes neither header nor details. The typed row
                ' and the blank row stay on screen, two in all.
                AnswerButton("中止")
                Key(frm, Keys.F12)
                Assert.Empty(Sql("SELECT * FROM bainm WHERE cd = 5").Rows)
                Assert.Empty(Details(101, 5))
                Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
            End Sub)
    End Sub

    <Fact>
    Public Sub Reregistration_ReplacesTheOldRows()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                Enter(frm.txtTOKUBAI, "1")
                Key(frm.txtTOKUBAI, Keys.Enter)
                GridTests.TypeCell(frm, 0, "NEW_UKIN", "110")
                Answer(Function(f) ChooseStores(f, 101))
                Key(frm, Keys.F12)
                Dim strDate As String = Date.Today.AddDays(10).ToString("yyyyMMdd")
                Assert.Equal({"1 " & GridTests.JAN_TEA & " 110 128 " & strDate, "2 " & GridTests.JAN_SHIRT & " 1500 1800 " & strDate}, Details(101, 1))
            End Sub)
    End Sub

    <Fact>
    Public Sub ImmediateApply_ChangesProductMasterAndLocksTheSlip()
        Run(Sub()
                ' Slip number 6 is created through NewSlip with 0 and "6". For this slip F12 also
                ' asks about immediate apply.
                Dim frm As frmMT0573 = GridTests.NewSlip(0, "6")
                GridTests.TypeCell(frm, 0, "JAN", GridTests.JAN_TEA)
                GridTests.TypeCell(frm, 0, "NEW_UKIN", "120")
                ' Answers are used in the order queued. Yes goes to the confirm box, then the
                ' store dialog gets store 101.
                AnswerButton("Yes")
                Answer(Function(f) ChooseStores(f, 101))
                Key(frm, Keys.F12)
                Assert.Equal({"変更売価の即時反映も同時に行いますか？"}, Messages)
                Dim strTea As String = GridTests.JAN_TEA
                ' Only the chosen store's product price changes, from 128 to 120 with ukins 129.
                ' Store 102 keeps 128 and 138.
                Assert.Equal({"101 120 129", "102 128 138"}, Sql("SELECT tenpo, ukin, ukins FROM syohn WHERE cd = @p0 AND tenpo IN (101, 102) ORDER BY tenpo", CLng(strTea)) _
                             .Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
                ' Applying leaves one history row and a difference row of -8, which is 120 minus
                ' the old 128.
                Assert.Single(Sql("SELECT * FROM baihn_hist WHERE tenpo = 101 AND cd = 6").Rows)
                Assert.Equal(-8D, CDec(Sql("SELECT sagaku FROM baisa WHERE tenpo = 101 AND cd = 6").Rows(0)(0)))

                ' Reopening slip 6 now reports it as executed and locks it. UKIN shows the old 128
                ' beside NEW_UKIN 120.
                Enter(frm.txtTOKUBAI, "6")
                Key(frm.txtTOKUBAI, Keys.Enter)
                Assert.Equal("この売価変更データは実行済みです。編集はできません。", Messages.Last)
                Assert.False(frm.mrsMEISAI.Enabled)
                Assert.Equal({128D, 120D}, {CDec(frm.mrsMEISAI(0, "UKIN").Value), CDec(frm.mrsMEISAI(0, "NEW_UKIN").Value)})
            End Sub)
    End Sub

    <Fact>
    Public Sub FailedRegistration_AppliesNothing()
        Run(Sub()
                ' number 6 was applied at store 102 earlier today; now the details cannot be written
                Sql("INSERT INTO baihn_hist SELECT kaisya, 102, 6, gyo, jan, strdate, dkin, dkins, ukin, ukins, class, chkdelete, befor_dkin, befor_dkins, befor_ukin, befor_ukins, befor_teika, tnmtno, pgmid FROM baihn_hist WHERE cd = 3")
                ' The check constraint rejects any baihn row numbered 6, so writing the details
                ' fails after the stores are chosen.
                Sql("ALTER TABLE baihn ADD CHECK (cd <> 6)")
                Dim frm As frmMT0573 = GridTests.NewSlip(0, "6")
                GridTests.TypeCell(frm, 0, "JAN", GridTests.JAN_TEA)
                GridTests.TypeCell(frm, 0, "NEW_UKIN", "120")
                AnswerButton("Yes")
                Answer(Function(f) ChooseStores(f, 101, 102))
                Key(frm, Keys.F12)
                ' The failure is reported. Store 102 still has only the history row inserted
                ' above, so nothing was applied there.
                Assert.Equal("予約番号 : 6 の登録(削除)に失敗しました。", Messages.Last)
                Assert.Single(Sql("SELECT * FROM baihn_hist WHERE tenpo = 102 AND cd = 6").Rows)
            End Sub)
    End Sub
End Class
