<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmClassJA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents List1 As ListBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        List1 = New ListBox()
        SuspendLayout()
        List1.Dock = DockStyle.Fill
        Controls.Add(List1)
        ClientSize = New System.Drawing.Size(640, 400)
        Name = "frmClassJA"
        Text = "クラスの授業の状況"
        ResumeLayout(False)

    End Sub

End Class
