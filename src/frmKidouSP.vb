'もう一つの版の開始ウィンドウ (中身は frmKidou と同じ)
Public Class frmKidouSP
    Inherits frmKidou

    Private Shared _instance As frmKidouSP

    ''' <summary>
    ''' Shadows the base property, so this class keeps its own single instance apart from the one in
    ''' frmKidou.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Instance() As frmKidouSP
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmKidouSP()
            Return _instance
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Name = "frmKidouSP"
    End Sub

End Class
