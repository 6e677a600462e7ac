<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTenall2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Grid1 As DataGridView

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Grid1 = New DataGridView()
        SuspendLayout()
        Grid1.Dock = DockStyle.Fill
        Grid1.ReadOnly = True
        Grid1.AllowUserToAddRows = False
        Controls.Add(Grid1)
        ClientSize = New System.Drawing.Size(640, 400)
        Name = "frmTenall2"
        Text = "全クラスの時間割"
        ResumeLayout(False)

    End Sub

End Class
