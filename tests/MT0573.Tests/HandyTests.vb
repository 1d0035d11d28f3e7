Imports MT0573

''' <summary>F5 handy import.</summary>
Public Class HandyTests
    ''' <summary>Records in the widths of INI\Handy.xml: 区分 1, 店番 3, 号機 2, 汎用 4, JAN 13, 数量 5, 日付 8, 時刻 6, 担当 6, 仕入先 6.</summary>
    Private Shared Sub WriteHandy(ByVal ParamArray strJANs() As String)
        ' Each record is one fixed-width line in the widths listed above. The JAN starts after
        ' 1+3+2+4 = 10 characters, so a 13-digit code fills characters 11 to 23. The quantity
        ' 00003 follows it. Only the JAN differs between records. The file is written under
        ' HandyDir, which the reset before each test deletes, so no earlier handy file is left
        ' over.
        IO.Directory.CreateDirectory(HandyDir)
        IO.File.WriteAllLines(IO.Path.Combine(HandyDir, "HtBaihen.dat"),
                              strJANs.Select(Function(j) "1" & "101" & "01" & "0000" & j & "00003" & "20261215" & "120000" & "000001" & "000000"))
    End Sub

    <Fact>
    Public Sub F5_ImportsHandyRecords()
        Run(Sub()
                ' The first record has a name, the second shows no name, and the third shows the
                ' no-department product. The last two share a JAN, so the import flags them as
                ' duplicate rows.
                WriteHandy(GridTests.JAN_TEA, "4900000000092", "4900000000078", GridTests.JAN_SHIRT, GridTests.JAN_SHIRT)
                Dim frm As frmMT0573 = GridTests.NewSlip()
                Key(frm, Keys.F5)
                Dim grid As GrapeCity.Win.ElTabelle.MultiRowSheet = frm.mrsMEISAI
                ' Six rows means the five imported records plus one empty input row at the end.
                Assert.Equal(6, grid.MaxMRows)
                Assert.Equal({"お茶 500ml", "", "部門なし 雑貨", "Tシャツ 赤 M"}, Enumerable.Range(0, 4).Select(Function(i) grid(i, "JAN_NM").Text))
                ' Only the no-name code and the no-department product come in with the delete box
                ' checked. The other three keep it unchecked.
                Assert.Equal({False, True, True, False, False}, Enumerable.Range(0, 5).Select(Function(i) CBool(grid(i, "chkDelete").Value)))
                Assert.Equal({150D, 80D, 128D}, {CDec(grid(0, "TEIKA").Value), CDec(grid(0, "DKIN").Value), CDec(grid(0, "UKIN").Value)})
                ' The grid's first row is held at index 1 of gudtMeisai. So its pre-change price
                ' equals row 0's UKIN of 128.
                Assert.Equal(128D, gudtMeisai(1).decBEFOR_UKIN)
                Assert.Equal({"部門 未登録  のデータがありました。 確認して下さい。", "4行目と 5行目の商品コードが同じです"}, Messages)
            End Sub)
    End Sub

    <Fact>
    Public Sub NoHandyFile_SaysSo()
        Run(Sub()
                Dim frm As frmMT0573 = GridTests.NewSlip()
                Key(frm, Keys.F5)
                ' Without HtBaihen.dat, F5 shows only this message. The grid keeps the single
                ' empty row the new slip began with.
                Assert.Equal({"取込み用のハンディーデータはありません"}, Messages)
                Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
            End Sub)
    End Sub

    <Fact>
    Public Sub WidthsFileNotNumeric_WarnsAtStart()
        Run(Sub()
                ' Handy_B.xml is a copy of Handy.xml with the JAN width 13 made non-numeric. It is
                ' read and written as Shift_JIS so the Japanese tags survive. The form validates
                ' it when it opens, not when F5 is pressed.
                Dim strHandy As String = IO.File.ReadAllText(IO.Path.Combine(AppDir, "INI", "Handy.xml"), Text.Encoding.GetEncoding("Shift_JIS"))
                IO.File.WriteAllText(IO.Path.Combine(AppDir, "INI", "Handy_B.xml"), strHandy.Replace(">13<", ">JAN<"), Text.Encoding.GetEncoding("Shift_JIS"))
                OpenMain()
                Assert.Equal({"設定ファイル Handy_B.xmlが無いか、又は 設定内容が不正です。"}, Messages)
            End Sub)
    End Sub
End Class
