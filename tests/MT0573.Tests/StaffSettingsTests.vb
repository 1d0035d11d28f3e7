Imports MT0573

''' <summary>Staff change (Shift+F1), screen settings (Shift+F5).</summary>
Public Class StaffSettingsTests
    ''' <summary>
    ''' Fills the password dialog's first text box, then presses OK.
    ''' </summary>
    Private Shared Function EnterPassword(ByVal f As Form, ByVal strPass As String) As Boolean
        f.Controls.OfType(Of TextBox).First.Text = strPass
        Return ClickButton(f, "OK")
    End Function

    ''' <summary>
    ''' Shift is pressed, then the function key, then Shift is released. This reaches the second key
    ''' layer and leaves Shift up for later keys.
    ''' </summary>
    Private Shared Sub ShiftKey(ByVal frm As frmMT0573, ByVal keyF As Keys)
        Key(frm, Keys.ShiftKey)
        Key(frm, keyF)
        Key(frm, Keys.ShiftKey, True)
    End Sub

    <Fact>
    Public Sub StaffWithPasswordTakesOver()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                ' Shift+F1 first opens a staff search list, then a password box. The two answers
                ' are queued in that order.
                Answer(Function(f) ChooseInList(f, "2"))
                Answer(Function(f) EnterPassword(f, "1234"))
                ShiftKey(frm, Keys.F1)
                ' Header slots 8 and 9 hold the staff code, padded to five digits, and the name.
                ' The globals take the new staff's number and level 9.
                Assert.Equal({"00002", "佐藤 花子"}, {frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)})
                Assert.Equal(2L, glngIni担当者)
                Assert.Equal(9, gintIni担当Level)
                Assert.Empty(Messages)
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongPassword_SaysSoAndSearchesAgain()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                Answer(Function(f) ChooseInList(f, "2"))
                Answer(Function(f) EnterPassword(f, "1111"))
                ' After the wrong password, the error box is accepted and the search list opens
                ' again. Choosing staff 1 leaves staff 1 in place.
                AnswerButton("OK")
                Answer(Function(f) ChooseInList(f, "1"))
                ShiftKey(frm, Keys.F1)
                Assert.Equal({"パスワードが違います。担当者入力できません"}, Messages)
                Assert.Equal({"00001", "山田 太郎"}, {frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)})
                Assert.Equal(1L, glngIni担当者)
            End Sub)
    End Sub

    Private Shared Function SettingsText() As String
        Return IO.File.ReadAllText(IO.Path.Combine(AppDir, "INI", "MT0573_予約入力.xml"))
    End Function

    <Fact>
    Public Sub SettingsAreSavedAndApplied()
        Run(Sub()
                Dim frm As frmMT0573 = OpenMain()
                ' The settings dialog's boxes are found by their current text. The reservation
                ' label and the name guidance message are changed, then 保存 is pressed.
                Answer(Function(f)
                           Dim lstText As List(Of TextBox) = f.Controls.OfType(Of TextBox).ToList
                           lstText.First(Function(t) t.Text = "予約番号*:").Text = "予約No:"
                           lstText.First(Function(t) t.Text = "特売名称を入力して下さい。").Text = "名称を入力"
                           Return ClickButton(f, "保存")
                       End Function)
                ShiftKey(frm, Keys.F5)
                Assert.Equal("予約No:", frm.lbl特売CD.Text)
                ' Each setting is stored as comma-separated fields inside its element. The label
                ' is the first field of Xml予約番号 and the message is the last field of Xml特売名称.
                Assert.Contains("<Xml予約番号>予約No:,0001,0001,0001,0001,00001,", SettingsText())
                Assert.Contains(",名称を入力,</Xml特売名称>", SettingsText())
                ' Pump lets the focus event run, so the function panel shows the saved guidance
                ' for the name box.
                frm.txtTOKUBAI_NM.Focus()
                Pump()
                Assert.Equal("名称を入力", frm.CntFP.mcntFPstrMsg)
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsCancelled_ChangeNothing()
        Run(Sub()
                Dim strBefore As String = SettingsText()
                Dim frm As frmMT0573 = OpenMain()
                Answer(Function(f)
                           f.Controls.OfType(Of TextBox).First(Function(t) t.Text = "予約番号*:").Text = "予約No:"
                           Return ClickButton(f, "中止")
                       End Function)
                ShiftKey(frm, Keys.F5)
                ' Pressing 中止 leaves both the screen label and the settings file exactly as
                ' before.
                Assert.Equal("予約番号*:", frm.lbl特売CD.Text)
                Assert.Equal(strBefore, SettingsText())
            End Sub)
    End Sub
End Class
