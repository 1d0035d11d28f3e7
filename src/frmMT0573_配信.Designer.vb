<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMT0573_配信
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMsg = New System.Windows.Forms.Label
        Me.clbTenpo = New System.Windows.Forms.CheckedListBox
        Me.btn実行 = New System.Windows.Forms.Button
        Me.btn中止 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        'lblMsg
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Location = New System.Drawing.Point(8, 8)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Text = "配信する店舗を選択して下さい。"
        'clbTenpo
        Me.clbTenpo.CheckOnClick = True
        Me.clbTenpo.Location = New System.Drawing.Point(8, 28)
        Me.clbTenpo.Name = "clbTenpo"
        Me.clbTenpo.Size = New System.Drawing.Size(304, 244)
        Me.clbTenpo.TabIndex = 0
        'btn実行
        Me.btn実行.Location = New System.Drawing.Point(148, 282)
        Me.btn実行.Name = "btn実行"
        Me.btn実行.Size = New System.Drawing.Size(80, 28)
        Me.btn実行.TabIndex = 1
        Me.btn実行.Text = "実行"
        'btn中止
        Me.btn中止.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn中止.Location = New System.Drawing.Point(232, 282)
        Me.btn中止.Name = "btn中止"
        Me.btn中止.Size = New System.Drawing.Size(80, 28)
        Me.btn中止.TabIndex = 2
        Me.btn中止.Text = "中止"
        'frmMT0573_配信
        Me.CancelButton = Me.btn中止
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(320, 318)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.clbTenpo)
        Me.Controls.Add(Me.btn実行)
        Me.Controls.Add(Me.btn中止)
        Me.Name = "frmMT0573_配信"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "配信店舗選択"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents clbTenpo As System.Windows.Forms.CheckedListBox
    Friend WithEvents btn実行 As System.Windows.Forms.Button
    Friend WithEvents btn中止 As System.Windows.Forms.Button
End Class
