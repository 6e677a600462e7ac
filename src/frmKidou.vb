Partial Public Class frmKidou
    Private Shared _instance As frmKidou

    Public Shared ReadOnly Property Instance() As frmKidou
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmKidou()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ' Centred on its owner. Unlike the other windows, it is not made an MDI child here.
        StartPosition = FormStartPosition.CenterParent
    End Sub

End Class
