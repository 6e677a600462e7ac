'一手戻し (元に戻す) のための写しの記録
Module ItteModosi

    '写し１件
    Public Structure tblItte
        ''' <summary>
        ''' In entry 0 this is the only field used: sItteAdd reads it as the count n of filled
        ''' entries 1..n and writes the new count back.
        ''' </summary>
        Dim intTesu As Integer  '記録したときの手数
        Dim intNum As Integer   '番号 (0 = 全部)。表の 0 番は記録した件数
        ''' <summary>
        ''' Holds whatever the caller passed: a copy of the whole array when intNum is 0, one
        ''' element otherwise, and an Object array from sItteO.
        ''' </summary>
        Dim objData As Object   '写し

        Public Sub Initialize()
            intTesu = 0
            intNum = 0
            objData = Nothing
        End Sub
    End Structure

    ''' <summary>
    ''' One history array per kind. Each Xxx1 table records the matching InXxx2020 array and is
    ''' pushed in the same call as its partner, under the same number.
    ''' </summary>
    Public ItteK(), ItteO(), ItteC(), ItteC1(), ItteR(), ItteR1(), ItteL(), ItteL1(), ItteT(), ItteT1(), ItteJ(), ItteS() As tblItte
    ''' <summary>
    ''' Entry limits per table. A pair such as ItteC and ItteC1 shares one limit, and a limit of
    ''' zero or less stops recording for it.
    ''' </summary>
    Public ItteKMAX, ItteOMAX, ItteCMAX, ItteRMAX, ItteLMAX, ItteTMAX, ItteSMAX, ItteJMAX As Integer
    Public ItteCount As Integer     '戻せる手の数
    Public TesuCNT As Integer       '手数
    Public gintItteFLG As Integer   '0 = 記録しない
    Public gintItteView As Integer
    Public BackFLG As Integer       '戻している間は 1 (写しを取らない)

    '写しを１件加える。上限に達したら一番古いものを捨てる
    Private Sub sItteAdd(ByRef tbl() As tblItte, ByVal intMAX As Integer, ByVal intNum As Integer, ByVal objData As Object)
        Dim n As Integer
        If gintItteFLG = 0 OrElse tbl Is Nothing OrElse intMAX <= 0 Then Exit Sub
        ' When the table is full, entries 2..n shift down to 1..n-1 and the oldest is dropped.
        ' E.g. intMAX 3, n 3: entries 2 and 3 become 1 and 2, n drops to 2, and the new copy lands
        ' at 3.
        n = tbl(0).intNum
        If n >= intMAX Then
            Array.Copy(tbl, 2, tbl, 1, n - 1)
            n = n - 1
        End If
        n = n + 1
        ' Grows with ten spare slots. Because tbl is ByRef, the caller's module array is replaced
        ' by the larger one.
        If n >= tbl.Length Then ReDim Preserve tbl(n + 10)
        tbl(n).intTesu = TesuCNT
        tbl(n).intNum = intNum
        tbl(n).objData = objData
        tbl(0).intNum = n
    End Sub

    Public Sub sItteC(ByVal i As Integer)
        If i = 0 Then
            ' Number 0 records every element, each copied through its own Clones. Any other number
            ' records only element i.
            sItteAdd(ItteC, ItteCMAX, 0, Array.ConvertAll(Class_Renamed, Function(x) x.Clones))
            sItteAdd(ItteC1, ItteCMAX, 0, Array.ConvertAll(InClass2020, Function(x) x.Clones))
        Else
            sItteAdd(ItteC, ItteCMAX, i, Class_Renamed(i).Clones)
            sItteAdd(ItteC1, ItteCMAX, i, InClass2020(i).Clones)
        End If
    End Sub

    Public Sub sItteR(ByVal i As Integer)
        If i = 0 Then
            sItteAdd(ItteR, ItteRMAX, 0, Array.ConvertAll(Room, Function(x) x.Clones))
            sItteAdd(ItteR1, ItteRMAX, 0, Array.ConvertAll(InRoom2020, Function(x) x.Clones))
        Else
            sItteAdd(ItteR, ItteRMAX, i, Room(i).Clones)
            sItteAdd(ItteR1, ItteRMAX, i, InRoom2020(i).Clones)
        End If
    End Sub

    Public Sub sItteL(ByVal i As Integer)
        If i = 0 Then
            ' Here the whole Lesson array goes through Array.Clone rather than per-element Clones.
            ' The single-element case stores Lesson(i) as it is.
            sItteAdd(ItteL, ItteLMAX, 0, Lesson.Clone)
            sItteAdd(ItteL1, ItteLMAX, 0, Array.ConvertAll(InLesson2020, Function(x) x.Clones))
        Else
            sItteAdd(ItteL, ItteLMAX, i, Lesson(i))
            sItteAdd(ItteL1, ItteLMAX, i, InLesson2020(i).Clones)
        End If
    End Sub

    Public Sub sItteT(ByVal i As Integer)
        If i = 0 Then
            sItteAdd(ItteT, ItteTMAX, 0, Teach.Clone)
            sItteAdd(ItteT1, ItteTMAX, 0, Array.ConvertAll(InTeach2020, Function(x) x.Clones))
        Else
            sItteAdd(ItteT, ItteTMAX, i, Teach(i))
            sItteAdd(ItteT1, ItteTMAX, i, InTeach2020(i).Clones)
        End If
    End Sub

    Public Sub sItteJ(ByVal i As Integer)
        If i = 0 Then
            ' Only one table here, with each JUGYO element copied by tJYUGYOClones.
            sItteAdd(ItteJ, ItteJMAX, 0, Array.ConvertAll(JUGYO, AddressOf tJYUGYOClones))
        Else
            sItteAdd(ItteJ, ItteJMAX, i, tJYUGYOClones(JUGYO(i)))
        End If
    End Sub

    Public Sub sItteS(ByVal i As Integer)
        If i = 0 Then
            sItteAdd(ItteS, ItteSMAX, 0, Array.ConvertAll(Sentaku, AddressOf tJYUGYOClones))
        Else
            sItteAdd(ItteS, ItteSMAX, i, tJYUGYOClones(Sentaku(i)))
        End If
    End Sub

    '授業の条件の表 (gintOPTKam、gintOPTAfterCLs、gintOPTAfterTEs) とその件数
    Public Sub sItteO()
        ' Six items in a fixed order: the three tables copied with Clone (Nothing stays Nothing),
        ' then their three counts.
        sItteAdd(ItteO, ItteOMAX, 0, New Object() {If(gintOPTKam Is Nothing, Nothing, gintOPTKam.Clone), If(gintOPTAfterCLs Is Nothing, Nothing, gintOPTAfterCLs.Clone), If(gintOPTAfterTEs Is Nothing, Nothing, gintOPTAfterTEs.Clone), gintOPTKamMAX, gintOPTAfterCLMAX, gintOPTAfterTEMAX})
    End Sub

End Module
