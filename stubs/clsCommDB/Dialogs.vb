'************************************************************************************************
' Stand-ins for the company's common dialogs (not available here): master search, password entry
' and product selection. Each reads PostgreSQL through the connection it is given.
'************************************************************************************************
Imports clsCommDB.modDB

Namespace clsCommDB
    ''' <summary>A dialog with a code/name list, OK (or a double-click, Enter) and 中止 (or Esc).</summary>
    Public Class mFrmList
        Inherits Form
        Public mcnnMate As Npgsql.NpgsqlConnection
        Protected ReadOnly mlvwList As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, _
                                                        .Location = New Point(8, 40), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Protected ReadOnly mlblCond As New Label With {.Location = New Point(8, 12), .AutoSize = True}
        Protected ReadOnly mbtnOK As New Button With {.Text = "OK", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Protected ReadOnly mbtnCancel As New Button With {.Text = "中止", .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

        Public Sub New()
            ClientSize = New Size(520, 420)
            StartPosition = FormStartPosition.CenterParent
            KeyPreview = True
            CancelButton = mbtnCancel
            mlvwList.Size = New Size(504, 330)
            mbtnOK.Location = New Point(350, 384)
            mbtnCancel.Location = New Point(436, 384)
            Controls.AddRange(New Control() {mlblCond, mlvwList, mbtnOK, mbtnCancel})
            AddHandler mbtnOK.Click, Sub() subChoose()
            AddHandler mlvwList.DoubleClick, Sub() subChoose()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter AndAlso mlvwList.Focused Then subChoose()
        End Sub

        Protected Sub subFill(ByVal dtb As DataTable)
            mlvwList.BeginUpdate()
            mlvwList.Items.Clear()
            For Each r As DataRow In dtb.Rows
                Dim itm As New ListViewItem(r(0).ToString)
                For i As Integer = 1 To dtb.Columns.Count - 1
                    itm.SubItems.Add(r(i).ToString)
                Next
                mlvwList.Items.Add(itm)
            Next
            mlvwList.EndUpdate()
            If mlvwList.Items.Count > 0 Then mlvwList.Items(0).Selected = True : mlvwList.Items(0).Focused = True
        End Sub

        Protected Overridable Sub subChoose()
        End Sub
    End Class
End Namespace

Namespace frmMS_GET
    ''' <summary>マスター検索: 3 stores, 14 staff, 28 reservation names of the stores in Cond1.</summary>
    Public Class mFrmMS_GET
        Inherits clsCommDB.mFrmList

        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String = ""
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String = ""
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mstrOutNM As String = ""

        Public Sub New()
            Text = "マスター検索"
            mlvwList.Columns.Add("コード", 100, HorizontalAlignment.Right)
            mlvwList.Columns.Add("名称", 380)
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Exit Sub
            mblnOutFlag = False
            Dim lngFrom As Long = If(mblnInCond1_Flag, mlngInCond1_From, 0)
            Dim lngTo As Long = If(mblnInCond1_Flag, mlngInCond1_To, Long.MaxValue)
            mlblCond.Text = If(mblnInCond1_Flag, mstrInCond1_Name & " " & lngFrom & " ～ " & lngTo, "")
            Dim strSQL As String
            Select Case mintInMaster
                Case 3
                    strSQL = "SELECT cd, nm FROM tenpo WHERE kaisya = @p0 AND cd BETWEEN @p1 AND @p2 ORDER BY cd"
                Case 14
                    strSQL = "SELECT cd, nm FROM tanto WHERE kaisya = @p0 AND cd BETWEEN @p1 AND @p2 ORDER BY cd"
                Case 28
                    strSQL = "SELECT cd, nm FROM bainm WHERE kaisya = @p0 AND tenpo BETWEEN @p1 AND @p2 ORDER BY cd"
                Case Else
                    strSQL = ""
            End Select
            subFill(If(strSQL = "", New DataTable, fncTable(mcnnMate, strSQL, mintInKaisya, lngFrom, lngTo)))
        End Sub

        Protected Overrides Sub subChoose()
            If mlvwList.SelectedItems.Count = 0 Then Exit Sub
            mlngOutCD = CLng(mlvwList.SelectedItems(0).Text)
            mstrOutNM = mlvwList.SelectedItems(0).SubItems(1).Text
            mblnOutFlag = True
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace

Namespace frmPassWord
    ''' <summary>パスワード入力: mintPassWord holds the number entered, 0 after 中止.</summary>
    Public Class mFrmPassWord
        Inherits Form
        Public mintPassWord As Integer
        Private ReadOnly mtxtPass As New TextBox With {.Location = New Point(100, 16), .Width = 120, .UseSystemPasswordChar = True}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(240, 90)
            StartPosition = FormStartPosition.CenterParent
            Dim btnOK As New Button With {.Text = "OK", .Location = New Point(64, 54), .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Text = "中止", .Location = New Point(150, 54), .DialogResult = DialogResult.Cancel}
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {New Label With {.Text = "パスワード:", .Location = New Point(8, 20), .AutoSize = True}, mtxtPass, btnOK, btnCancel})
            AddHandler mtxtPass.KeyPress, Sub(s, e) e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar))
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then mtxtPass.Text = "" : mintPassWord = 0 : mtxtPass.Focus()
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK Then mintPassWord = CInt(Val(mtxtPass.Text))
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace

Namespace frmMT2_SYOHN_SELECT
    ''' <summary>商品選択: the store's products found by name or code; one, or several when mblnMultiSelect.</summary>
    Public Class mFrmMT2_SYOHN_SELECT
        Inherits clsCommDB.mFrmList

        Public Structure OutSYOHN
            Dim lngCD As Long
            Dim strSYOHNNM As String
            Dim intBUMON As Integer
            Dim intTAX As Integer
            Dim intMAKER As Integer
            Dim strHINBAN As String
            Dim intCOLOR As Integer
            Dim intSIZE As Integer
            Dim intCLASS As Integer
            Dim decDKINZ As Decimal
            Dim decUKINZ As Decimal
            Dim decDKINS As Decimal
            Dim decUKINS As Decimal
            Dim decTEIKA As Decimal
        End Structure

        Public CommDB As clsCommDB.mclsCommDB
        Public mintInKaisya As Integer
        Public mintInTENPO As Integer
        Public mblnMultiSelect As Boolean
        Public mbln初期表示 As Boolean
        Public rbn定価 As New RadioButton With {.Text = "定価", .Location = New Point(300, 10), .AutoSize = True}
        Public rbn売単価 As New RadioButton With {.Text = "売単価", .Location = New Point(390, 10), .AutoSize = True}
        Public mblnOutFlag As Boolean
        Public mudtOutSYOHN() As OutSYOHN
        Public mintOutSYOHN_Max As Integer
        Private ReadOnly mtxtFind As New TextBox With {.Location = New Point(8, 8), .Width = 180}
        Private ReadOnly mbtnFind As New Button With {.Text = "検索", .Location = New Point(196, 6)}
        Private mdtbSYOHN As DataTable

        Public Sub New()
            Text = "商品選択"
            ClientSize = New Size(720, 420)
            mlvwList.Size = New Size(704, 330)
            mbtnOK.Location = New Point(550, 384)
            mbtnCancel.Location = New Point(636, 384)
            For Each c As String() In {New String() {"JAN", "120"}, New String() {"商品名", "220"}, New String() {"品番", "100"}, _
                                       New String() {"定価", "80"}, New String() {"原単価", "80"}, New String() {"売単価", "80"}}
                mlvwList.Columns.Add(c(0), CInt(c(1)))
            Next
            Controls.AddRange(New Control() {mtxtFind, mbtnFind, rbn定価, rbn売単価})
            AcceptButton = mbtnFind
            AddHandler mbtnFind.Click, Sub() subFind()
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            mlvwList.MultiSelect = mblnMultiSelect
            mlvwList.CheckBoxes = mblnMultiSelect
            mblnOutFlag = False
            If mbln初期表示 Then subFind()
        End Sub

        ''' <summary>Lists the products of the store whose name or code holds the text searched for.</summary>
        Private Sub subFind()
            mdtbSYOHN = fncTable(CommDB.mcnnMate, "SELECT cd, nm, hinban, teika, dkin, ukin, bumon, uritax, maker, colono, sizeno, class, dkins, ukins FROM syohn " & _
                                 "WHERE kaisya = @p0 AND tenpo = @p1 AND deldate = 0 AND (nm LIKE @p2 OR cd::text LIKE @p2) ORDER BY cd", _
                                 mintInKaisya, mintInTENPO, "%" & mtxtFind.Text.Trim & "%")
            subFill(mdtbSYOHN)
            mlvwList.Focus()
        End Sub

        Protected Overrides Sub subChoose()
            Dim lst As New List(Of OutSYOHN)
            For i As Integer = 0 To mlvwList.Items.Count - 1
                If If(mblnMultiSelect, mlvwList.Items(i).Checked, mlvwList.Items(i).Selected) Then
                    Dim r As DataRow = mdtbSYOHN.Rows(i)
                    lst.Add(New OutSYOHN With {.lngCD = CLng(r("cd")), .strSYOHNNM = CStr(r("nm")), .strHINBAN = CStr(r("hinban")), _
                        .intBUMON = CInt(r("bumon")), .intTAX = CInt(r("uritax")), .intMAKER = CInt(r("maker")), .intCOLOR = CInt(r("colono")), _
                        .intSIZE = CInt(r("sizeno")), .intCLASS = CInt(r("class")), .decTEIKA = CDec(r("teika")), .decDKINZ = CDec(r("dkin")), _
                        .decUKINZ = CDec(r("ukin")), .decDKINS = CDec(r("dkins")), .decUKINS = CDec(r("ukins"))})
                End If
            Next
            If lst.Count = 0 Then Exit Sub
            mudtOutSYOHN = lst.ToArray
            mintOutSYOHN_Max = lst.Count
            mblnOutFlag = True
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
