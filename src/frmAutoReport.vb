Partial Public Class frmAutoReport
    Private Shared _instance As frmAutoReport

    Public Shared ReadOnly Property Instance() As frmAutoReport
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmAutoReport()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
    End Sub

    '配置の報告: 全部のコマ数と、まだ置いていないコマ数
    Public Sub frmAutoReport_Paint(ByVal sender As Object)
        ' Refreshes gintKOMA and gintNOKORI first, so the text reflects the current placements.
        sCountKOMA()
        ' The placed count is the total minus the unplaced count. E.g. 3 slots with 1 unplaced
        ' reads 2 placed.
        Label1.Text = "授業のコマ数　" & gintKOMA & vbCrLf & "配置済み　　　" & (gintKOMA - gintNOKORI) & vbCrLf & "未配置　　　　" & gintNOKORI
    End Sub

End Class
