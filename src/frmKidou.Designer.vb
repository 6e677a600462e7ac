<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmKidou
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Label1 = New Label()
        SuspendLayout()
        Label1.Dock = DockStyle.Fill
        Label1.Text = "[ファイル]メニューの[開く]で時間割データを開いてください。"
        Controls.Add(Label1)
        ClientSize = New System.Drawing.Size(640, 400)
        Name = "frmKidou"
        Text = "はじめに"
        ResumeLayout(False)

    End Sub

End Class
