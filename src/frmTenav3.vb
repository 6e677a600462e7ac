'指定した授業の手直し表。表示は frmTenall2 と同じ
Friend Class frmTenav3
    Inherits frmTenall2

    Public Tenav3tblVI() As TENAOSI.TenaTBL
    Public IndexOfShitei As Integer

    Public Sub New()
        MyBase.New()
        Name = "frmTenav3"
        Text = "手直し"
    End Sub

    Public Sub frmTenav3_Paint(ByVal sender As Object)
        frmTenall2_Paint(sender)
    End Sub

End Class
