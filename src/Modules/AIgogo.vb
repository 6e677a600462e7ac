'授業をコマ表に置く
Module AIgogo

    '未配置の授業１件
    Public Structure tblNOKORI
        ''' <summary>
        ''' In element 0 this field holds the number of used entries instead of a lesson number.
        ''' sNokoriAdd reads it to find the next free index (entries live at 1..n) and writes the
        ''' new count back.
        ''' </summary>
        Dim intNum As Integer   '授業番号 (0 番の intNum は件数)
        ''' <summary>
        ''' intC, intR, intL and intT repeat the four ids of CRLT, so an entry can be read without
        ''' going through the slot.
        ''' </summary>
        Dim intC As Integer
        Dim intR As Integer
        Dim intL As Integer
        Dim intT As Integer
        Dim CRLT As ClassRoomSlot
    End Structure

    ''' <summary>
    ''' sJSSETALL resets this to two elements, which leaves NOKORI(0).intNum at 0. sNokoriAdd grows
    ''' it by ten spare elements whenever it is full.
    ''' </summary>
    Public NOKORI() As tblNOKORI

    ''' <summary>
    ''' クラス・教室・科目・先生のコマ表と NOKORI を空にして、授業と選択授業を置き直す。
    ''' </summary>
    Public Sub sJSSETALL(ByVal blnALL As Boolean)
        ' All four grids are replaced with fresh ones before anything is placed, sized 0..count
        ' for classes, rooms, lessons and teachers. sCellAdd only appends, so without this the
        ' entries from the previous layout would stay next to the new ones.
        ReDim InClass2020(gintClass) : InitTbINand2(InClass2020)
        ReDim InRoom2020(gintRoom) : InitTbINand2(InRoom2020)
        ReDim InLesson2020(gintLesson) : InitTbINand2(InLesson2020)
        ReDim InTeach2020(gintTeach) : InitTbINand2(InTeach2020)
        ReDim NOKORI(1)
        gintKOMA = 0
        gintNOKORI = 0
        ' Regular lessons are placed first and elective lessons second, both into the grids and
        ' NOKORI that were emptied above.
        SETAllJUGYOSub()
        SETAllSJYUSub()
    End Sub

    '確定の授業 (保護レベル 20 以上)
    Public Sub sJSetKakutei(ByVal i As Integer, ByVal u As Integer, ByVal k As Integer, ByVal intDay As Integer, ByVal intHour As Integer)
        ' Regular lessons go through sJSetRun on JUGYO(i). It reads the day and hour of every slot
        ' in u's group from JUGYO(i) itself.
        sJSetRun(False, i, u)
    End Sub

    ''' <summary>
    ''' Handled exactly as sJSetKakutei: sJSetRun on JUGYO(i), starting from slot u.
    ''' </summary>
    Public Sub sJSetTujyo(ByVal i As Integer, ByVal u As Integer, ByVal k As Integer, ByVal intDay As Integer, ByVal intHour As Integer, ByVal knum As Integer)
        sJSetRun(False, i, u)
    End Sub

    '選択合同展開ＴＴ授業
    Public Sub sJSetKakutei2(ByVal i As Integer, ByVal u As Integer, ByVal k As Integer, ByVal intDay As Integer, ByVal intHour As Integer)
        ' Elective lessons go through the same routine with blnSentaku set to True. That reads
        ' Sentaku(i) and places one entry for each row that is flagged for the koma.
        sJSetRun(True, i, u)
    End Sub

    ''' <summary>
    ''' Same path as sJSetKakutei2.
    ''' </summary>
    Public Sub sJSetTujyo2(ByVal i As Integer, ByVal u As Integer, ByVal k As Integer, ByVal intDay As Integer, ByVal intHour As Integer)
        sJSetRun(True, i, u)
    End Sub

    ''' <summary>
    ''' スロット u と intJnum が同じスロットを、それぞれの曜日・時限のコマに置く。未配置のまとまりは NOKORI へ。
    ''' 選択授業は、そのコマ番号に "○" がある行すべてを置く。
    ''' </summary>
    Private Sub sJSetRun(ByVal blnSentaku As Boolean, ByVal i As Integer, ByVal u As Integer)
        Dim z As Integer, r As Integer
        Dim ent As tblNKJH
        ' J is a structure copy, but its arrays are the same objects as in the table. This routine
        ' only reads them.
        Dim J As TblAllJYUGYO = If(blnSentaku, Sentaku(i), JUGYO(i))
        For z = 1 To J.numMAX
            ' Only slots in the same consecutive group as slot u are handled. For example, if
            ' slots 3 and 4 both have intJnum 3, calling with u = 3 or u = 4 places both of them.
            If J.intNKJH(z).intJnum <> J.intNKJH(u).intJnum Then Continue For
            ' A slot whose day or hour is 0 or below is unplaced. The group goes into NOKORI once,
            ' through the slot whose intKnum equals its intJnum: for slots 3 and 4 in group 3,
            ' only slot 3 adds an entry. Electives record row 1, regular lessons record CRLT(0).
            If J.intDnum(z) <= 0 OrElse J.intHnum(z) <= 0 Then
                If J.intNKJH(z).intKnum = J.intNKJH(z).intJnum Then sNokoriAdd(i, If(blnSentaku, J.CRLT(1), J.CRLT(0)))
                Continue For
            End If
            ' ent is a copy, so the changes to intNum and intHOPT below reach only the grids,
            ' never J.intNKJH.
            ent = J.intNKJH(z)
            ' intNum becomes the index into JUGYO or Sentaku. fintLjikanT and the duplicate test
            ' in sCellAdd rely on it.
            ent.intNum = i
            If blnSentaku Then
                '選択授業のコマは保護レベル 29 より上で Sentaku を指す
                If ent.intHOPT <= 29 Then ent.intHOPT += 30S
                ' Each row is tested at character position intKnum of its jFlg, counting from 1. A
                ' "○" at position 2 means that row joins koma 2.
                For r = 1 To J.intCRLTMAX
                    If Mid(New String(J.CRLT(r).jFlg), ent.intKnum, 1) = "○" Then sCRLTAdd(J.CRLT(r), J.intDnum(z), J.intHnum(z), ent)
                Next r
            Else
                ' A regular lesson has a single set of ids, CRLT(0).
                sCRLTAdd(J.CRLT(0), J.intDnum(z), J.intHnum(z), ent)
            End If
        Next z
    End Sub

    ''' <summary>
    ''' The same entry goes into the class, room, lesson and teacher grids at the same day and hour.
    ''' sCellAdd skips an id of 0 or one beyond its grid, so for example a slot without a room fills
    ''' only three grids.
    ''' </summary>
    Private Sub sCRLTAdd(ByVal c As ClassRoomSlot, ByVal d As Integer, ByVal h As Integer, ByVal ent As tblNKJH)
        sCellAdd(InClass2020, c.intC, d, h, ent)
        sCellAdd(InRoom2020, c.intR, d, h, ent)
        sCellAdd(InLesson2020, c.intL, d, h, ent)
        sCellAdd(InTeach2020, c.intT, d, h, ent)
    End Sub

    ''' <summary>
    ''' Arrays are reference types, so writing through cel changes the grid held in tbl. A copied
    ''' tblINDH2020 value would not carry the change back.
    ''' </summary>
    Private Sub sCellAdd(ByVal tbl() As tblIN2020, ByVal n As Integer, ByVal d As Integer, ByVal h As Integer, ByVal ent As tblNKJH)
        Dim k As Integer
        ' Ids must lie in 1..Length-1, and day and hour must lie within the grid. Callers pass a
        ' day and hour of at least 1, because sJSetRun skips slots at 0.
        If n <= 0 OrElse n >= tbl.Length OrElse d >= tbl(n).DDHH.Length OrElse h >= tbl(n).DDHH(d).Length Then Exit Sub
        Dim cel() As tblINDH2020 = tbl(n).DDHH(d)
        '同じ選択授業の同じコマは１度だけ
        For k = 1 To cel(h).IntNumZero
            If cel(h).IntNKJH_AR(k).intNum = ent.intNum AndAlso cel(h).IntNKJH_AR(k).intKnum = ent.intKnum AndAlso (cel(h).IntNKJH_AR(k).intHOPT > 29) = (ent.intHOPT > 29) Then Exit Sub
        Next k
        ' Entries live at 1..IntNumZero, and element 0 is unused. When the count reaches the
        ' length, the array grows by gintNKJHMAX: from 0..10 to 0..21 on the 11th entry.
        cel(h).IntNumZero += 1
        If cel(h).IntNumZero >= cel(h).IntNKJH_AR.Length Then ReDim Preserve cel(h).IntNKJH_AR(cel(h).IntNumZero + gintNKJHMAX)
        cel(h).IntNKJH_AR(cel(h).IntNumZero) = ent
    End Sub

    Private Sub sNokoriAdd(ByVal i As Integer, ByVal c As ClassRoomSlot)
        Dim n As Integer = NOKORI(0).intNum + 1
        ' After ReDim NOKORI(1), the first entry fits at index 1. The second (n = 2) grows the
        ' array to 0..12.
        If n >= NOKORI.Length Then ReDim Preserve NOKORI(n + 10)
        NOKORI(n).intNum = i
        NOKORI(n).intC = c.intC
        NOKORI(n).intR = c.intR
        NOKORI(n).intL = c.intL
        NOKORI(n).intT = c.intT
        NOKORI(n).CRLT = c
        NOKORI(0).intNum = n
    End Sub

    '科目名が学活・道徳などの担任の授業か (sSJTanninCHG と同じ名前)
    Private Function fblnTanninLesson(ByVal L As Integer) As Boolean
        ' Lesson numbers outside 1..gintLesson never count as homeroom lessons. The name is
        ' trimmed before matching, so surrounding spaces do not matter, and GSTRLHRname adds one
        ' more accepted name.
        If L <= 0 OrElse L > gintLesson Then Return False
        Select Case Trim(Lesson(L).strName)
            Case "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", "道徳", "総合", "総合的学習", "課題研究", GSTRLHRname
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' 先生のコマの種類: 0 空き、1 授業、2 担任の授業 (学活など)、3 特別な授業、4 特別な担任の授業。
    ''' </summary>
    Public Function fintLjikanT(ByRef cel As tblINDH2020, ByVal TT As Integer) As Integer
        ' Only the first entry of the cell decides the kind. An empty cell gives 0. Otherwise the
        ' result is 1 or 2 depending on the homeroom name, plus 2 when intSpecialP is 1 or more,
        ' so a special LHR lesson gives 2 + 2 = 4.
        Dim L As Integer, SP As Integer
        If cel.IntNumZero <= 0 Then Return 0
        Dim e As tblNKJH = cel.IntNKJH_AR(1)
        ' Entries with intHOPT below 29 point into JUGYO. The others point into Sentaku and get
        ' their lesson through intLLgetin, which is passed TT.
        If e.intHOPT < 29 Then
            L = JUGYO(e.intNum).CRLT(0).intL
            SP = JUGYO(e.intNum).intSpecialP
        Else
            L = intLLgetin(e.intNum, e.intHOPT, e.intKnum, e.intKnum, 4, TT)
            SP = Sentaku(e.intNum).intSpecialP
        End If
        Return If(fblnTanninLesson(L), 2, 1) + If(SP >= 1, 2, 0)
    End Function

    '授業の組の一つを入れ替える (1 クラス、2 教室、3 科目、4 先生)
    Private Sub sCRLTchange(ByRef c As ClassRoomSlot, ByVal intFLD As Integer, ByVal intOLD As Integer, ByVal intNEW As Integer)
        ' A field changes only if it still holds intOLD, so a call with an outdated old value does
        ' nothing. An intFLD outside 1..4 changes nothing.
        Select Case intFLD
            Case 1 : If c.intC = intOLD Then c.intC = intNEW
            Case 2 : If c.intR = intOLD Then c.intR = intNEW
            Case 3 : If c.intL = intOLD Then c.intL = intNEW
            Case 4 : If c.intT = intOLD Then c.intT = intNEW
        End Select
    End Sub

    Public Sub sJchange(ByVal j As Integer, ByVal intFLD As Integer, ByVal intOLD As Integer, ByVal intNEW As Integer)
        ' The array element is passed ByRef, so the change lands in JUGYO(j) itself. The grids are
        ' then rebuilt from scratch to match.
        sCRLTchange(JUGYO(j).CRLT(0), intFLD, intOLD, intNEW)
        sJSSETALL(True)
    End Sub

    Public Sub sSchange(ByVal i As Integer, ByVal intFLD As Integer, ByVal intOLD As Integer, ByVal intNEW As Integer, ByVal intRow As Integer)
        ' Row intRow of elective i is edited the same way, and then everything is rebuilt.
        sCRLTchange(Sentaku(i).CRLT(intRow), intFLD, intOLD, intNEW)
        sJSSETALL(True)
    End Sub

    ''' <summary>
    ''' 行を外したあとの選択授業の行数を数え直し、コマ表を置き直す。
    ''' </summary>
    Public Sub AllSJ_PrepareAI()
        ' Rows are counted from 1 until the first row whose four ids add up to 0, capped at the
        ' old intCRLTMAX. This works with RemoveCRLT, which packs the kept rows to the front and
        ' blanks the rest: with 4 rows of which 2 are kept, n becomes 2.
        Dim i As Integer, n As Integer
        For i = 1 To gintSJyugyo
            n = 0
            Do While n < Sentaku(i).intCRLTMAX AndAlso Sentaku(i).CRLT(n + 1).intC + Sentaku(i).CRLT(n + 1).intR + Sentaku(i).CRLT(n + 1).intL + Sentaku(i).CRLT(n + 1).intT <> 0
                n = n + 1
            Loop
            Sentaku(i).intCRLTMAX = n
        Next i
        ' The placement is redone with the new row counts.
        sJSSETALL(True)
    End Sub

End Module
