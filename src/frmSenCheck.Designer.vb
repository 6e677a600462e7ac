<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSenCheck
    Inherits frmSentakuBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSenCheck))
        Frame4.SuspendLayout()
        SuspendLayout()
        ' 
        ' frmSenCheck
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(120.0F, 120.0F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ClientSize = New System.Drawing.Size(714, 355)
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Location = New System.Drawing.Point(0, 0)
        LowPer = 20
        Name = "frmSenCheck"
        Text = "対象となる選択授業の選択"
        Frame4.ResumeLayout(False)
        ResumeLayout(False)

    End Sub

End Class
