Imports MT0573
Imports GrapeCity.Win.ElTabelle

''' <summary>Product entry, F7 product selection, F9 discount, 全対象 / 全対象外.</summary>
Public Class GridTests
    ''' <summary>
    ''' JAN_TEA's check digit: from the right, the twelve digits before it give 1×3 + 9×3 + 4×1 = 34
    ''' with zeros elsewhere, and (10 − 4) mod 10 = 6, its last digit.
    ''' </summary>
    Friend Const JAN_TEA As String = "4900000000016"      '食品 8%, 定価 150, 売単価 128
    Friend Const JAN_SHIRT As String = "4900000000023"    '衣料 10%, 定価 2000, 売単価 1800

    ''' <summary>Store 101, a new number (5) dated in some days (5): 新規 with its blank row.</summary>
    Friend Shared Function NewSlip(Optional ByVal intDays As Integer = 5, Optional ByVal strNo As String = "5") As frmMT0573
        Dim frm As frmMT0573 = OpenMain()
        Enter(frm.txtTOKUBAI, strNo)
        Enter(frm.txtTOKUBAI_NM, "テスト売変")
        ' The start date is typed as eight digits with no slashes, and the Enter key is sent after
        ' it so the form acts on the date as it would when keyed.
        frm.txtSDate.Text = Date.Today.AddDays(intDays).ToString("yyyyMMdd")
        Key(frm.txtSDate, Keys.Enter)
        Return frm
    End Function

    ''' <summary>Types into a cell and moves on as Enter does; False when the form kept the cell.</summary>
    Friend Shared Function TypeCell(ByVal frm As frmMT0573, ByVal intRow As Integer, ByVal strKey As String, ByVal strText As String) As Boolean
        With frm.mrsMEISAI
            ' Grid rows count from 0 here, while gudtMeisai and the form's messages count rows
            ' from 1.
            .ActiveMRowIndex = intRow
            .ActiveCellKey = strKey
            .ActiveCell.Text = strText
            ' NextColumn moves on as Enter does. A check that refuses the value keeps the same row
            ' and cell active, and after Pump the return compares them with the row and key typed
            ' into.
            .KeyAction(MKeyAction.NextColumn)
            Pump()
            Return Not (.ActiveMRowIndex = intRow AndAlso .ActiveCellKey = strKey)
        End With
    End Function

    <Fact>
    Public Sub ProductEntryFillsRowComputesTaxAndToggles()
        Run(Sub()
                Dim frm As frmMT0573 = NewSlip()
                Dim grid As MultiRowSheet = frm.mrsMEISAI
                ' A registered JAN fills maker, name and part number and the master prices. It
                ' also adds a blank row headed *, which is why two rows exist afterwards.
                Assert.True(TypeCell(frm, 0, "JAN", JAN_TEA))
                Assert.Equal({"東西食品", "お茶 500ml", "TEA-500"}, {grid(0, "MAKERNM").Value, grid(0, "JAN_NM").Value, grid(0, "HINBAN").Value})
                Assert.Equal({1D, 150D, 80D, 128D}, {CDec(grid(0, "CLASS").Value), CDec(grid(0, "TEIKA").Value), CDec(grid(0, "DKIN").Value), CDec(grid(0, "UKIN").Value)})
                Assert.Equal(2, grid.MaxMRows)
                Assert.Equal({"1", "*"}, {grid.RowHeaders(0, 0).Caption, grid.RowHeaders(1, 0).Caption})

                Assert.True(TypeCell(frm, 0, "NEW_DKIN", "85"))
                Assert.True(TypeCell(frm, 0, "NEW_UKIN", "125"))
                ' The tax-included amounts use the tea's 8 %: 85 × 1.08 = 91.8 is kept as 91, so
                ' the fraction is dropped, and 125 × 1.08 = 135.
                Assert.Equal({85D, 91D, 125D, 135D}, {gudtMeisai(1).decDKIN, gudtMeisai(1).decDKINS, gudtMeisai(1).decUKIN, gudtMeisai(1).decUKINS})

                ' The click point lies 10 px inside the column that follows the row header and the
                ' first 13 column headers, and 10 px below the header row, which is row 0. The
                ' asserts show that a click there toggles chkDelete.
                Dim intX As Integer = grid.RowHeaders.GetColumnWidth(0) + 10
                For intCol As Integer = 0 To 12
                    intX += grid.ColumnHeaders(intCol, 0).Size.Width
                Next
                Dim intY As Integer = grid.ColumnHeaders(0, 0).Size.Height + 10
                Fire(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, intX, intY, 0))
                Assert.Equal(True, grid(0, "chkDelete").Value)
                Assert.Equal(1, gudtMeisai(1).intchkDelete)
                ' A second click on the same spot clears the mark again, so the click toggles
                ' intchkDelete between 1 and 0.
                Fire(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, intX, intY, 0))
                Assert.Equal(0, gudtMeisai(1).intchkDelete)

                ' another product in the row leaves no new selling price of the one before
                Assert.True(TypeCell(frm, 0, "JAN", JAN_SHIRT))
                Assert.Equal({0D, 0D, 0D}, {CDec(grid(0, "NEW_UKIN").Value), gudtMeisai(1).decUKIN, gudtMeisai(1).decUKINS})
            End Sub)
    End Sub

    <Fact>
    Public Sub ProductCodeChecks_KeepTheCellWithTheirMessage()
        Run(Sub()
                Dim frm As frmMT0573 = NewSlip()
                ' This code fails the check digit, since 6 is expected. The next two pass the
                ' check but are not in the product master. Messages keeps the order of these
                ' calls.
                Assert.False(TypeCell(frm, 0, "JAN", "4900000000017"))
                Assert.False(TypeCell(frm, 0, "JAN", "4900000000092"))
                Assert.False(TypeCell(frm, 0, "JAN", "4900000000061"))
                Assert.True(TypeCell(frm, 0, "JAN", JAN_TEA))
                ' An empty code is refused even on a row that already held a product.
                Assert.False(TypeCell(frm, 0, "JAN", ""))
                Assert.True(TypeCell(frm, 0, "JAN", JAN_TEA))
                ' Row 1 is the blank row. The same JAN as in row 0 is refused there, and the
                ' message names both rows counted from 1.
                Assert.False(TypeCell(frm, 1, "JAN", JAN_TEA))
                Assert.Equal({"商品コードのチェックディジット エラー", "商品 未登録", "商品 未登録", "商品コードの入力がありません", "2行目と 1行目の商品コードが同じです"}, Messages)
                ' Refused entries add no row, so one product row and the blank row remain.
                Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
            End Sub)
    End Sub

    <Fact>
    Public Sub TaxAmounts_FollowDepartmentTaxClassAndSwitchDate()
        Run(Sub()
                Dim frm As frmMT0573 = NewSlip()
                ' This product's department has tax type 1, and 300 becomes 330, which is 10 %.
                ' The product in row 1 gets no tax, because its 900 stays 900.
                Assert.True(TypeCell(frm, 0, "JAN", "4900000000047"))
                Assert.Equal(1, gudtEtc(1).intTax)
                Assert.True(TypeCell(frm, 0, "NEW_DKIN", "300"))
                Assert.Equal(330D, gudtMeisai(1).decDKINS)
                Assert.True(TypeCell(frm, 1, "JAN", "4900000000054"))
                Assert.True(TypeCell(frm, 1, "NEW_DKIN", "900"))
                Assert.Equal(900D, gudtMeisai(2).decDKINS)
                ' The same 1000 gives 8 % tax with the date 20190930 and 10 % with 20191001. The
                ' tax-excluded call turns 1100 back into 1000 on the later date.
                Assert.Equal(1080D, fncGet税込額(1000D, 0, 20, 20190930))
                Assert.Equal(1100D, fncGet税込額(1000D, 0, 20, 20191001))
                Assert.Equal(1000D, fncGet税抜額(1100D, 0, 20, 20191001))

                ' no tax master row for the department: the new selling price is not taken
                Sql("DELETE FROM taxmf WHERE cd = 2")
                ' Once the tax master row is gone the rate comes back as 0, and the tea's new
                ' selling price is refused with the cell kept active.
                Assert.True(TypeCell(frm, 2, "JAN", JAN_TEA))
                Assert.False(TypeCell(frm, 2, "NEW_UKIN", "120"))
                Assert.Equal("税率の取得失敗。 税率 = 0", Messages.Last)
            End Sub)
    End Sub

    <Fact>
    Public Sub F7_AddsChosenProductsSkipsEnteredOnes()
        Run(Sub()
                Dim frm As frmMT0573 = NewSlip()
                TypeCell(frm, 0, "JAN", JAN_TEA)
                ' The answer is set up before F7, so the dialog that F7 opens runs a search and
                ' picks three products. One of them is the tea already in row 0.
                Answer(Function(f) ClickButton(f, "検索") AndAlso ChooseInList(f, JAN_TEA, JAN_SHIRT, "4900000000078"))
                Key(frm, Keys.F7)
                Dim grid As MultiRowSheet = frm.mrsMEISAI
                ' The tea is not added again, so the rows are tea, shirt, the no-department item
                ' and the blank row: four in all.
                Assert.Equal(4, grid.MaxMRows)
                Assert.Equal({"お茶 500ml", "Tシャツ 赤 M", "部門なし 雑貨"}, {grid(0, "JAN_NM").Value, grid(1, "JAN_NM").Value, grid(2, "JAN_NM").Value})
                ' A single message names only the first code that was skipped, followed by 等.
                Assert.Equal("既に入力されている商品がありました。 " & JAN_TEA & "  等。" & vbCrLf & "これらは追加登録されません。", Messages.Single)
                Assert.Equal(False, grid(1, "chkDelete").Value)
                ' The product without a department comes in already marked chkDelete, and its
                ' detail, index 3, holds 1.
                Assert.Equal(True, grid(2, "chkDelete").Value)
                Assert.Equal(1, gudtMeisai(3).intchkDelete)
            End Sub)
    End Sub

    <Fact>
    Public Sub F9_SetsDiscountedPriceOnListOrSellingPrice()
        Run(Sub()
                Dim frm As frmMT0573 = NewSlip()
                Key(frm, Keys.F9)
                ' F9 with no product rows puts its message on the function-key panel's message
                ' line.
                Assert.Equal("登録データがありません。", frm.CntFP.mcntFPstrMsg)
                TypeCell(frm, 0, "JAN", JAN_TEA)
                TypeCell(frm, 1, "JAN", JAN_SHIRT)
                frm.txt値引率.Text = "10"
                ' The Yes answer is set before F9 so the box F9 brings up is answered.
                AnswerButton("Yes")
                Key(frm, Keys.F9)
                ' 定価 less 10 %, without the tax of the row's own department (8 % and 10 %)
                Assert.Equal({125D, 1637D}, {CDec(frm.mrsMEISAI(0, "NEW_UKIN").Value), CDec(frm.mrsMEISAI(1, "NEW_UKIN").Value)})
                ' Tea: 150 × 0.9 = 135, which holds 10 of 8 % tax, gives 125. Shirt: 2000 × 0.9 =
                ' 1800, which holds 163.6 of 10 % tax, and taking off 163 leaves 1637. gudtMeisai
                ' holds the same values as the grid.
                Assert.Equal({125D, 1637D}, {gudtMeisai(1).decUKIN, gudtMeisai(2).decUKIN})
                frm.rbn売単価.Checked = True
                frm.txt値引率.Text = "15"
                AnswerButton("Yes")
                Key(frm, Keys.F9)
                ' On the 売単価 basis no tax is taken off: 128 × 0.85 = 108.8 gives 109, and 1800 ×
                ' 0.85 = 1530.
                Assert.Equal({109D, 1530D}, {gudtMeisai(1).decUKIN, gudtMeisai(2).decUKIN})
            End Sub)
    End Sub

    <Fact>
    Public Sub AllTargetAndAllExcluded()
        Run(Sub()
                Dim frm As frmMT0573 = NewSlip()
                TypeCell(frm, 0, "JAN", JAN_TEA)
                TypeCell(frm, 1, "JAN", JAN_SHIRT)
                ' 全対象外 marks chkDelete on both product rows and sets their intchkDelete to 1. 全対象
                ' then clears both back to 0.
                frm.btnTaisyoGai.PerformClick()
                Assert.Equal({True, True}, {frm.mrsMEISAI(0, "chkDelete").Value, frm.mrsMEISAI(1, "chkDelete").Value})
                Assert.Equal({1, 1}, {gudtMeisai(1).intchkDelete, gudtMeisai(2).intchkDelete})
                frm.btnTaisyo.PerformClick()
                Assert.Equal({False, False}, {frm.mrsMEISAI(0, "chkDelete").Value, frm.mrsMEISAI(1, "chkDelete").Value})
                Assert.Equal({0, 0}, {gudtMeisai(1).intchkDelete, gudtMeisai(2).intchkDelete})
            End Sub)
    End Sub
End Class
