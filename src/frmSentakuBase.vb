'選択授業を選ぶウィンドウの元: Frame4 に選択授業ごとのチェックボックス
Public Class frmSentakuBase
    Inherits Form

    ''' <summary>
    ''' Fills the whole form. The Load handler refills it each time.
    ''' </summary>
    Protected WithEvents Frame4 As New GroupBox With {.Text = "選択合同展開ＴＴ授業", .Dock = DockStyle.Fill}
    Public LowPer As Integer

    Public Sub New()
        Controls.Add(Frame4)
    End Sub

    Private Sub frmSentakuBase_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        Frame4.Controls.Clear()
        For i = 1 To gintSJyugyo
            ' One box per elective, with Tag holding its Sentaku number. Boxes sit 24 pixels
            ' apart, so i = 1 is at y 28.
            Frame4.Controls.Add(New CheckBox With {.Text = Trim(Sentaku(i).strName), .Tag = i, .AutoSize = True, .Location = New Point(12, 4 + 24 * i)})
        Next i
    End Sub

End Class
