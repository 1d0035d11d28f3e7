''' <summary>
''' 画面項目の設定 (Shift+F5): edits the key items gudt項目Data(2..5). 保存 writes them back and
''' returns DialogResult.Yes, so the caller saves and applies them; 中止 changes nothing.
''' </summary>
Public Class frmMT0573_設定
    '列：名称, 表示, 初期化, 順序, TabStop, Focus, 既定値, ガイド
    Private ReadOnly mstrCaption() As String = {"名称", "表示", "初期化", "順序", "Tab", "Focus", "既定値", "ガイド"}
    ''' <summary>
    ''' Left edge of each of the eight columns, in the same order as mstrCaption; with mintWidth at
    ''' the same index, a caption label and every row's control share one column slot.
    ''' </summary>
    Private ReadOnly mintLeft() As Integer = {8, 140, 184, 236, 292, 332, 380, 480}
    Private ReadOnly mintWidth() As Integer = {128, 40, 48, 52, 36, 44, 96, 328}
    ''' <summary>
    ''' Indexed by (KeyCtrl value, column); only rows 2 to 5 are filled, so rows 0 and 1 stay
    ''' Nothing and are never read.
    ''' </summary>
    Private mctrlItem(5, 7) As Control

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmMT0573_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intCol As Integer
        For intCol = 0 To 7
            Me.Controls.Add(New Label With {.Text = mstrCaption(intCol), .Location = New Point(mintLeft(intCol), 8), .Size = New Size(mintWidth(intCol), 18)})
        Next
        For intNo As Integer = KeyCtrl.店舗 To KeyCtrl.適用日付
            Dim udt As 項目 = gudt項目Data(intNo)
            mctrlItem(intNo, 0) = New TextBox With {.Text = udt.strName}
            mctrlItem(intNo, 1) = New CheckBox With {.Checked = udt.intLevel > 0}
            mctrlItem(intNo, 2) = New CheckBox With {.Checked = udt.intInit > 0}
            ' Maximum is set before Value because object initializers assign in order; Value must
            ' lie in 0..99 (Minimum defaults to 0), or setting it throws
            ' ArgumentOutOfRangeException.
            mctrlItem(intNo, 3) = New NumericUpDown With {.Maximum = 99, .Value = udt.intIndex}
            mctrlItem(intNo, 4) = New CheckBox With {.Checked = udt.intTabStop <> 0}
            mctrlItem(intNo, 5) = New CheckBox With {.Checked = udt.intFocus > 0}
            mctrlItem(intNo, 6) = New TextBox With {.Text = udt.strNewSet}
            mctrlItem(intNo, 7) = New TextBox With {.Text = udt.strMemo1}
            For intCol = 0 To 7
                ' Row top is 30 + (intNo - 2) * 28, so 店舗 (2) sits at y 30 and 適用日付 (5) at y 114,
                ' below the captions at y 8.
                mctrlItem(intNo, intCol).SetBounds(mintLeft(intCol), 30 + (intNo - 2) * 28, mintWidth(intCol), 22)
                ' intNo * 10 + intCol, e.g. row 3 column 6 gets 36, so Tab crosses a row left to
                ' right and then moves to the next row.
                mctrlItem(intNo, intCol).TabIndex = intNo * 10 + intCol
                Me.Controls.Add(mctrlItem(intNo, intCol))
            Next
        Next
    End Sub

    Private Sub btn保存_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn保存.Click
        For intNo As Integer = KeyCtrl.店舗 To KeyCtrl.適用日付
            With gudt項目Data(intNo)
                .strName = mctrlItem(intNo, 0).Text
                ' 表示するときは元のレベル(1以上)を残す
                .intLevel = If(CType(mctrlItem(intNo, 1), CheckBox).Checked, Math.Max(.intLevel, 1), 0)
                .intInit = If(CType(mctrlItem(intNo, 2), CheckBox).Checked, 1, 0)
                .intIndex = CInt(CType(mctrlItem(intNo, 3), NumericUpDown).Value)
                .intTabStop = If(CType(mctrlItem(intNo, 4), CheckBox).Checked, 1, 0)
                .intFocus = If(CType(mctrlItem(intNo, 5), CheckBox).Checked, 1, 0)
                .strNewSet = mctrlItem(intNo, 6).Text
                .strMemo1 = mctrlItem(intNo, 7).Text
            End With
        Next
        ' The values are already written into gudt項目Data here, and setting DialogResult closes the
        ' modal form with Yes.
        Me.DialogResult = DialogResult.Yes
    End Sub
End Class
