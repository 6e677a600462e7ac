Partial Public Class fmLOG
    Private Shared _instance As fmLOG

    Public Shared ReadOnly Property Instance() As fmLOG
        Get
            ' The window is rebuilt after a close disposes it, so callers get a window that is not
            ' disposed.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New fmLOG()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ' Opens inside the main MDI window.
        MdiParent = mdi2020.Instance
    End Sub

End Class
