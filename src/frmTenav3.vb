'指定した授業の手直し表。行はその授業のクラスだけ、表示は frmTenall2 と同じ
Friend Class frmTenav3
    Inherits frmTenall2

    ''' <summary>
    ''' Must be set before the rows are built, because the For Each in sNarabiSET fails on Nothing.
    ''' </summary>
    Public Tenav3tblVI() As TENAOSI.TenaTBL
    Public IndexOfShitei As Integer

    Public Sub New()
        MyBase.New()
        Name = "frmTenav3"
        Text = "手直し"
    End Sub

    '行の順: 表の授業 (29 より上は選択授業) のクラスを、クラス番号の順に
    Public Overrides Sub sNarabiSET()
        Dim lst As New List(Of Integer), i As Integer
        For Each t As TENAOSI.TenaTBL In Tenav3tblVI
            If t.intHOPT < 29 Then
                lst.Add(JUGYO(t.intNum).CRLT(0).intC)
            Else
                For i = 1 To Sentaku(t.intNum).intCRLTMAX
                    lst.Add(Sentaku(t.intNum).CRLT(i).intC)
                Next i
            End If
        Next
        ' Drops class 0 and below, removes repeats and sorts. E.g. {2, 1, 2, 0} becomes {1, 2}.
        intNarabi = lst.Where(Function(c) c > 0).Distinct.OrderBy(Function(c) c).ToArray
    End Sub

    Public Sub frmTenav3_Paint(ByVal sender As Object)
        ' When the order is missing, the base drawing calls the Overridable sNarabiSET, so the
        ' rows come from this class's override.
        frmTenall2_Paint(sender)
    End Sub

End Class
