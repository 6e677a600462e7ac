Partial Public Class PrnSetT
    Private Shared _instance As PrnSetT

    Public Shared ReadOnly Property Instance() As PrnSetT
        Get
            ' A fresh window is built when none exists or the last one was closed and disposed.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New PrnSetT()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
    End Sub

End Class
