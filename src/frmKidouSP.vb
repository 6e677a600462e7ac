Partial Public Class frmKidouSP
    Private Shared _instance As frmKidouSP

    Public Shared ReadOnly Property Instance() As frmKidouSP
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmKidouSP()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        StartPosition = FormStartPosition.CenterParent
    End Sub

End Class
