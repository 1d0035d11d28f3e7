''' <summary>
''' 配信店舗の選択 (F12): 実行 returns DialogResult.Yes with the checked stores in mlstSelTenpo;
''' 中止 or Esc cancels.
''' </summary>
Public Class frmMT0573_配信
    '入力：処理店舗、店舗一覧(CD,NM)
    Public mintInTenpo As Integer
    Public mdtbInTenpo As DataTable
    '出力：選択店舗
    Public mlstSelTenpo As New List(Of Integer)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmMT0573_配信_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        clbTenpo.Items.Clear()
        For Each dtr As DataRow In mdtbInTenpo.Rows
            ' Each item starts checked only when its CD equals mintInTenpo; item order follows
            ' mdtbInTenpo's rows, which btn実行_Click uses to map checked indices back to CD.
            clbTenpo.Items.Add(String.Format("{0,5} {1}", dtr("CD"), dtr("NM")), CInt(dtr("CD")) = mintInTenpo)
        Next
    End Sub

    Private Sub btn実行_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn実行.Click
        mlstSelTenpo.Clear()
        For Each intIdx As Integer In clbTenpo.CheckedIndices
            mlstSelTenpo.Add(CInt(mdtbInTenpo.Rows(intIdx)("CD")))
        Next
        ' 店舗の選択が無ければ閉じない
        If mlstSelTenpo.Count = 0 Then Exit Sub
        ' Reached only with at least one store checked; setting DialogResult closes the modal
        ' form.
        Me.DialogResult = DialogResult.Yes
    End Sub
End Class
