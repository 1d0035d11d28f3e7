Imports MT0573

''' <summary>Start, F3 cancel, F1 end, Shift.</summary>
Public Class StartTests
    ''' <summary>
    ''' Line breaks in the panel labels become spaces, so a two-line caption compares as "F1 終了".
    ''' </summary>
    Private Shared Function KeyTexts(ByVal frm As frmMT0573) As List(Of String)
        Return frm.CntFP.Controls.OfType(Of Label).Select(Function(l) l.Text.Replace(vbCrLf, " ")).ToList
    End Function

    <Fact>
    Public Sub StartShowsHeaderStoreAndReservations()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                With frm.CntHP
                    ' Header slots in order: title, company, version, store label and code,
                    ' terminal label and number, staff label, code and name.
                    Assert.Equal({"予約売変入力処理", "サンプル商事株式会社", "Ver 1.0.0.0", "店舗番号:", "101", "端末番号:", "5", "担当者:", "1", "山田 太郎"}, .mcntHP_NAME)
                End With
                Assert.Equal("101", frm.txtTenpo.Text)
                Assert.Equal("本店", frm.lblTenpoNM.Text)
                ' Each combo entry is the reservation number right-aligned to five characters, a
                ' space, then its name.
                Assert.Equal({"    1 年末セール", "    2 秋の特売", "    3 本日の売変"}, frm.cboTOKUBAI.Items.Cast(Of String))
                Assert.Contains("F1 終了", KeyTexts(frm))
                Assert.True(frm.lblTaxName.Visible)
                Assert.Equal("価格は税抜額", frm.lblTaxName.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub TaxCaption_HiddenOnlyForTaxExclusiveWithoutName()
        Run(Sub()
                ' With the tax name blank and the default tax type, the caption is hidden. Setting
                ' tax_type to 1 shows it with the tax-included wording even though the name is
                ' still blank.
                Sql("UPDATE kaisya SET tax_name = ''")
                Assert.False(OpenMain().lblTaxName.Visible)
                Sql("UPDATE kaisya SET tax_type = 1")
                Dim frm As frmMT0573 = OpenMain()
                Assert.True(frm.lblTaxName.Visible)
                Assert.Equal("価格は税込額", frm.lblTaxName.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub F3_ClearsBackToKeyEntry()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                ' The text is set without leaving the box. Enter alone loads the slip: two details
                ' plus the input row.
                frm.txtTOKUBAI.Text = "1"
                Key(frm.txtTOKUBAI, Keys.Enter)
                Assert.Equal(2, frm.mrsMEISAI.MaxMRows - 1)
                Assert.Equal("変更", frm.lbl処理区分.Text)
                ' F3 empties the grid, the mode and the number, name and date boxes, and reopens
                ' the number box. The store stays 101.
                Key(frm, Keys.F3)
                Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
                Assert.Equal("", frm.lbl処理区分.Text)
                Assert.Equal("", frm.txtTOKUBAI.Text)
                Assert.Equal("", frm.txtTOKUBAI_NM.Text)
                Assert.Equal("", frm.txtSDate.Text)
                Assert.True(frm.txtTOKUBAI.Enabled)
                Assert.Equal("101", frm.txtTenpo.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub F1_WritesStaffBackAndEnds()
        Run(Sub()
                Dim strIni As String = IO.Path.Combine(AppDir, "INI", "CommDB.xml")
                ' The startup file now names staff 2 with level 0. F1 writes level 9 back, which
                ' is the level staff 2 gets on login in the staff tests, so the startup value is
                ' not kept.
                IO.File.WriteAllText(strIni, IO.File.ReadAllText(strIni).Replace("<Xml担当者>1<", "<Xml担当者>2<").Replace("<Xml担当Level>1<", "<Xml担当Level>0<"))
                Dim frm As frmMT0573 = OpenMain()
                Assert.Equal("佐藤 花子", frm.CntHP.mcntHP_NAME(9))
                Key(frm, Keys.F1)
                Assert.False(frm.Visible)
                ' F1 hides the form and leaves the shared connection closed.
                Assert.Equal(ConnectionState.Closed, gobjCommDB.mcnnMate.State)
                Dim xml As New Xml.XmlDocument
                xml.Load(strIni)
                Assert.Equal("2", xml.SelectSingleNode("//Xml担当者").InnerText)
                Assert.Equal("9", xml.SelectSingleNode("//Xml担当Level").InnerText)
            End Sub)
    End Sub

    <Fact>
    Public Sub ShiftShowsSecondFkeyLayer()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                ' While Shift is held, the panel shows the second layer. The key-up restores the
                ' first, so F1 again reads 終了.
                Key(frm, Keys.ShiftKey)
                Assert.Contains("F1  担当者", KeyTexts(frm))
                Assert.Contains("F5  設定", KeyTexts(frm))
                Key(frm, Keys.ShiftKey, True)
                Assert.Contains("F1 終了", KeyTexts(frm))
                Assert.DoesNotContain("F1  担当者", KeyTexts(frm))
            End Sub)
    End Sub
End Class
