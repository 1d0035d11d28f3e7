<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMT0573_設定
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
        Me.btn保存 = New System.Windows.Forms.Button
        Me.btn中止 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        'btn保存
        Me.btn保存.Location = New System.Drawing.Point(644, 156)
        Me.btn保存.Name = "btn保存"
        Me.btn保存.Size = New System.Drawing.Size(80, 28)
        Me.btn保存.TabIndex = 90
        Me.btn保存.Text = "保存"
        'btn中止
        Me.btn中止.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn中止.Location = New System.Drawing.Point(728, 156)
        Me.btn中止.Name = "btn中止"
        Me.btn中止.Size = New System.Drawing.Size(80, 28)
        Me.btn中止.TabIndex = 91
        Me.btn中止.Text = "中止"
        'frmMT0573_設定
        Me.CancelButton = Me.btn中止
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(816, 192)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn保存)
        Me.Controls.Add(Me.btn中止)
        Me.Name = "frmMT0573_設定"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "画面項目の設定"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents btn保存 As System.Windows.Forms.Button
    Friend WithEvents btn中止 As System.Windows.Forms.Button
End Class
