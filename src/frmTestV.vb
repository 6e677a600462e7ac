Partial Public Class frmTestV
    Private Shared _instance As frmTestV

    Public Shared ReadOnly Property Instance() As frmTestV
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTestV()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
    End Sub

    '学年ごとに、そのクラスと授業に要るコマ数
    Public Sub frmTestV_Paint(ByVal sender As Object)
        Dim n As Integer, c As Integer, i As Integer, r As Integer, intKoma As Integer
        List1.Items.Clear()
        ' Nothing is listed until tNen exists.
        If tNen Is Nothing Then Exit Sub
        For n = 0 To tNen.Length - 1
            List1.Items.Add(If(tNen(n) = "", "（学年なし）", tNen(n)))
            For c = 1 To gintClass
                ' The class grade is trimmed before comparing, but the grade name is not.
                If Trim(Class_Renamed(c).strZoku1) <> tNen(n) Then Continue For
                intKoma = 0
                For i = 1 To gintJyugyo
                    ' An ordinary lesson adds all numMAX slots to its CRLT(0) class, whether
                    ' placed or not.
                    If JUGYO(i).CRLT(0).intC = c Then intKoma += JUGYO(i).numMAX
                Next i
                For i = 1 To gintSJyugyo
                    For r = 1 To Sentaku(i).intCRLTMAX
                        If Sentaku(i).CRLT(r).intC = c Then
                            intKoma += Sentaku(i).numMAX
                            ' Exit For counts an elective once per class, even if the class
                            ' appears on several rows. E.g. a class with one one-slot lesson and
                            ' one one-slot elective shows 2 コマ.
                            Exit For
                        End If
                    Next r
                Next i
                List1.Items.Add("　" & Trim(Class_Renamed(c).strName) & "　" & intKoma & "コマ")
            Next c
        Next n
    End Sub

    Private Sub frmTestV_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The list is filled on each load.
        frmTestV_Paint(Me)
    End Sub

End Class
