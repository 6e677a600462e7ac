Partial Public Class frmClassJA
    Private Shared _instance As frmClassJA

    Public Shared ReadOnly Property Instance() As frmClassJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmClassJA()
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        MdiParent = mdi2020.Instance
    End Sub

    'クラスごとの配置済みのコマ数と未配置のコマ数
    Public Sub frmClassJA_Paint(ByVal sender As Object)
        Dim c As Integer, i As Integer, r As Integer, z As Integer, d As Integer, h As Integer
        Dim intPut As Integer, intRest As Integer
        List1.Items.Clear()
        For c = 1 To gintClass
            intPut = 0
            intRest = 0
            ' Classes beyond the length of InClass2020 report 0 placed rather than failing.
            If c < InClass2020.Length Then
                For d = 1 To gintDay
                    For h = 1 To gintHour
                        ' Counts cells holding at least one lesson, not the number of lessons in
                        ' them.
                        If InClass2020(c).DDHH(d)(h).IntNumZero > 0 Then intPut += 1
                    Next h
                Next d
            End If
            For i = 1 To gintJyugyo
                ' An ordinary lesson belongs to the class of CRLT(0). Its slot z is unplaced while
                ' intDnum(z) is 0.
                If JUGYO(i).CRLT(0).intC = c Then
                    For z = 1 To JUGYO(i).numMAX
                        If JUGYO(i).intDnum(z) = 0 Then intRest += 1
                    Next z
                End If
            Next i
            For i = 1 To gintSJyugyo
                For r = 1 To Sentaku(i).intCRLTMAX
                    If Sentaku(i).CRLT(r).intC = c Then
                        For z = 1 To Sentaku(i).numMAX
                            ' An elective slot counts for class c only if it is still unplaced and
                            ' the row's jFlg has ○ at the slot's intKnum position. Mid is 1-based,
                            ' so intKnum 1 checks the first character. A class listed on two rows
                            ' is counted once per row.
                            If Sentaku(i).intDnum(z) = 0 AndAlso Mid(New String(Sentaku(i).CRLT(r).jFlg), Sentaku(i).intNKJH(z).intKnum, 1) = "○" Then intRest += 1
                        Next z
                    End If
                Next r
            Next i
            List1.Items.Add(Trim(Class_Renamed(c).strName) & "　配置 " & intPut & "　未配置 " & intRest)
        Next c
    End Sub

End Class
