<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmClassA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel1 As FlowLayoutPanel
    Friend WithEvents _Command3_0 As Button
    Friend WithEvents _Command3_1 As Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Panel1 = New FlowLayoutPanel()
        _Command3_0 = New Button()
        _Command3_1 = New Button()
        SuspendLayout()
        Panel1.Dock = DockStyle.Fill
        Panel1.AutoScroll = True
        _Command3_0.Text = "次へ"
        _Command3_0.Dock = DockStyle.Bottom
        _Command3_1.Text = "前へ"
        _Command3_1.Dock = DockStyle.Bottom
        Controls.Add(Panel1)
        Controls.Add(_Command3_0)
        Controls.Add(_Command3_1)
        ClientSize = New System.Drawing.Size(640, 400)
        Name = "frmClassA"
        Text = "クラス一覧"
        ResumeLayout(False)

    End Sub

End Class
