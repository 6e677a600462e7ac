' Hands out one shared instance of the form, building a new one after the old is disposed, and
' recenters it on load when misplaced.
Partial Public Class frmSenCheck
    Private Shared _instance As frmSenCheck

    Public Shared ReadOnly Property Instance() As frmSenCheck
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSenCheck()
            Return _instance
        End Get
    End Property

    Private Sub frmSenCheck_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Only the top-left corner is tested, so a form that hangs partly outside mdi2020's bounds
        ' keeps its location.
        If Not My.Forms.mdi2020.DesktopBounds.Contains(Me.Location) Then
            Me.CenterToParent()
        End If
    End Sub

End Class
