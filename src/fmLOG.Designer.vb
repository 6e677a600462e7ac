<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class fmLOG
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Text1 As TextBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Text1 = New TextBox()
        SuspendLayout()
        Text1.Multiline = True
        Text1.ReadOnly = True
        Text1.ScrollBars = ScrollBars.Both
        Text1.Dock = DockStyle.Fill
        Controls.Add(Text1)
        ClientSize = New System.Drawing.Size(640, 400)
        Name = "fmLOG"
        Text = "ログ"
        ResumeLayout(False)

    End Sub

End Class
