<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PrnSetT
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        SuspendLayout()
        ClientSize = New System.Drawing.Size(640, 400)
        Name = "PrnSetT"
        Text = "印刷の設定"
        ResumeLayout(False)

    End Sub

End Class
