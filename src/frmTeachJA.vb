Partial Public Class frmTeachJA
    Private Shared _instance As frmTeachJA

    Public Shared ReadOnly Property Instance() As frmTeachJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTeachJA()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
    End Sub

    '先生ごとの授業時間数 (CountTjikan の合計、授業、担任の授業)
    Public Sub frmTeachJA_Paint(ByVal sender As Object)
        Dim t As Integer
        ' CountTjikan fills Tjikan first. Without this call, the list would show hours from an
        ' earlier count.
        CountTjikan()
        List1.Items.Clear()
        For t = 1 To gintTeach
            ' One line per teacher from 1 to gintTeach, so Teach(0) is never listed.
            List1.Items.Add(Trim(Teach(t).strName) & "　計 " & Tjikan(t, 0) & "　授業 " & Tjikan(t, 1) & "　担任 " & Tjikan(t, 2))
        Next t
    End Sub

End Class
