Imports SolvaNex.Define2

'コマ表への授業の配置、数え直し、番号の振り直し、一手戻しの記録
Public Class PlacementTests

    ''' <summary>
    ''' f supplies the per-row flag characters and becomes an empty array when it is omitted.
    ''' </summary>
    Private Shared Function Crlt(c%, r%, l%, t%, Optional f$ = "") As ClassRoomSlot
        Return New ClassRoomSlot With {.intC = c, .intR = r, .intL = l, .intT = t, .jFlg = f.ToCharArray}
    End Function

    '各スロット {Knum, Jnum, HOPT, 曜日, 時限}
    Private Shared Sub Lsn(ByRef J As TblAllJYUGYO, n%, ParamArray s As Integer()())
        ' numMAX becomes the number of slot arrays, and slot z (from 1) is filled from array z -
        ' 1, so index 0 of the lesson's tables stays untouched.
        J.intNum = n : J.numMAX = s.Length
        For z = 1 To s.Length
            J.intNKJH(z).intKnum = s(z - 1)(0) : J.intNKJH(z).intJnum = s(z - 1)(1)
            ' CShort narrows the value to the Short the field holds; the test further down
            ' compares it with 10S.
            J.intNKJH(z).intHOPT = CShort(s(z - 1)(2))
            J.intDnum(z) = s(z - 1)(3) : J.intHnum(z) = s(z - 1)(4)
        Next
    End Sub

    'クラス 1A,1B、教室 R1,R2、科目 国語,学活、先生 T1..T3、授業３件 (1 は２時間続き＋確定１)、選択１件 (２行)
    Private Shared Sub Build()
        ' Counts and flags are reset first. Tables are filled from index 1, and JUGYO and Sentaku
        ' each get one spare entry beyond their counts.
        Fresh()
        gSPFlg = 0 : gSPFlg2 = 0 : BackFLG = 0 : gintItteFLG = 1 : gintLCNT = 0 : gintLSPCNT = 0
        gintClass = 2 : ReDim Class_Renamed(2) : InitTbClass(Class_Renamed)
        gintRoom = 2 : ReDim Room(2) : InitTbClass(Room)
        gintLesson = 2 : ReDim Lesson(2) : InitTbLesson(Lesson)
        gintTeach = 3 : ReDim Teach(3) : InitTbTeach(Teach)
        For i = 1 To 3
            If i < 3 Then
                ' Class i uses room i as its own, and "AB"(i - 1) picks the letter, giving 1A and
                ' 1B.
                Class_Renamed(i).intNum = i : Class_Renamed(i).strName = "1" & "AB"(i - 1) : Class_Renamed(i).intRoom = i
                Room(i).intNum = i : Room(i).strName = "R" & i
                Lesson(i).intNum = i : Lesson(i).strName = If(i = 1, "国語", "学活")
            End If
            Teach(i).intNum = i : Teach(i).strName = "T" & i
        Next
        gintJyugyo = 3 : ReDim JUGYO(4) : InitTbJYUGYO(JUGYO)
        ' Lesson 1 has a Jnum 1 run at day 1, periods 1 and 2, plus a separate HOPT 20 slot at day
        ' 2, period 3. Lesson 2 is unplaced (day 0). Lesson 3 sits at day 4, period 2, with
        ' teacher 1 and subject 2.
        Lsn(JUGYO(1), 1, {1, 1, 10, 1, 1}, {2, 1, 10, 1, 2}, {3, 3, 20, 2, 3}) : JUGYO(1).CRLT(0) = Crlt(1, 1, 1, 1)
        Lsn(JUGYO(2), 2, {1, 1, 10, 0, 0}) : JUGYO(2).CRLT(0) = Crlt(2, 2, 2, 2)
        Lsn(JUGYO(3), 3, {1, 1, 10, 4, 2}) : JUGYO(3).CRLT(0) = Crlt(1, 1, 2, 1)
        gintSJyugyo = 1 : ReDim Sentaku(2) : InitTbGOUDO(Sentaku)
        Lsn(Sentaku(1), 1, {1, 1, 30, 3, 1}, {2, 2, 40, 3, 2})
        Sentaku(1).strName = "選択" : Sentaku(1).intCRLTMAX = 2
        ' Row 1 (class 1, teacher 3) marks both slots; row 2 (class 2, teacher 1) marks only the
        ' first.
        Sentaku(1).CRLT(1) = Crlt(1, 1, 1, 3, "○○") : Sentaku(1).CRLT(2) = Crlt(2, 2, 1, 1, "○×")
    End Sub

    'コマの k 番目の授業 {intNum, intKnum, intJnum, intHOPT}
    Private Shared Function E(c As tblINDH2020, Optional k% = 1) As Integer()
        Return {c.IntNKJH_AR(k).intNum, c.IntNKJH_AR(k).intKnum, c.IntNKJH_AR(k).intJnum, c.IntNKJH_AR(k).intHOPT}
    End Function

    '授業のスロット "Jnum/HOPT@曜日,時限" を並べたもの
    Private Shared Function Slots(J As TblAllJYUGYO) As String
        Return String.Join(" ", Enumerable.Range(1, J.numMAX).Select(Function(z) $"{J.intNKJH(z).intJnum}/{J.intNKJH(z).intHOPT}@{J.intDnum(z)},{J.intHnum(z)}"))
    End Function

    <Fact>
    Public Sub PlaceAllFillsGridsAndListsUnplaced()
        Build()
        ' Lesson 1 fills class 1 at (1,1), (1,2) and (2,3), and lesson 3 shows in teacher 1's and
        ' subject 2's grids. The elective occupies class 2 only at day 3, period 1, while teacher
        ' 3 also gets period 2.
        sJSSETALL(True)
        Dim c = InClass2020(1).DDHH
        Assert.Equal(1, c(1)(1).IntNumZero)
        Assert.Equal({1, 1, 1, 10}, E(c(1)(1)))
        Assert.Equal({1, 2, 1, 10}, E(c(1)(2)))
        Assert.Equal({1, 3, 3, 20}, E(c(2)(3)))
        Assert.Equal({3, 1, 1, 10}, E(InTeach2020(1).DDHH(4)(2)))
        Assert.Equal({3, 1, 1, 10}, E(InLesson2020(2).DDHH(4)(2)))
        Assert.Equal({1, 1, 1, 30}, E(InClass2020(2).DDHH(3)(1)))
        Assert.Equal({1, 1, 1, 30}, E(InRoom2020(2).DDHH(3)(1)))
        Assert.Equal(0, InClass2020(2).DDHH(3)(2).IntNumZero)
        Assert.Equal({1, 2, 2, 40}, E(InTeach2020(3).DDHH(3)(2)))
        ' NOKORI(0).intNum matches gintNOKORI here, and entry 1 is the unplaced lesson 2 with its
        ' class 2.
        Assert.Equal(1, NOKORI(0).intNum)
        Assert.Equal(2, NOKORI(1).intNum)
        Assert.Equal(2, NOKORI(1).intC)
        ' Six placed slots: lesson 1's three, lesson 3's one and the elective's two.
        Assert.Equal(6, gintKOMA)
        Assert.Equal(1, gintNOKORI)
        ' iOPT(2, 3) records the HOPT 20 of lesson 1's slot at day 2, period 3.
        Assert.Equal(20, JUGYO(1).iOPT(2, 3))
    End Sub

    <Fact>
    Public Sub PlaceAllClearsIncompleteAndLowersUnplacedFixed()
        Build()
        ' Removing lesson 3's teacher and elective row 2's room leaves both incomplete, and
        ' unplaced lesson 2 is given HOPT 20.
        JUGYO(3).CRLT(0).intT = 0
        Sentaku(1).CRLT(2).intR = 0
        JUGYO(2).intNKJH(1).intHOPT = 20
        sJSSETALL(True)
        ' The incomplete lesson and elective are taken off the grid, lesson 3's day is reset to 0
        ' and lesson 2's HOPT drops back to 10.
        Assert.Equal(0, JUGYO(3).intDnum(1))
        Assert.Equal(0, InClass2020(1).DDHH(4)(2).IntNumZero)
        Assert.Equal(0, InClass2020(1).DDHH(3)(1).IntNumZero)
        Assert.Equal(2, NOKORI(0).intNum)
        Assert.Equal(10S, JUGYO(2).intNKJH(1).intHOPT)
        Assert.Equal(4, gintKOMA)
        Assert.Equal(2, gintNOKORI)
        ' With both special flags at 5, the same incomplete lesson and elective are expected to
        ' show in class 1's cells again.
        gSPFlg = 5 : gSPFlg2 = 5
        JUGYO(3).intDnum(1) = 4 : JUGYO(3).intHnum(1) = 2
        sJSSETALL(True)
        Assert.Equal(1, InClass2020(1).DDHH(4)(2).IntNumZero)
        Assert.Equal(1, InClass2020(1).DDHH(3)(1).IntNumZero)
    End Sub

    <Fact>
    Public Sub RenumberClassRoomTeachCloseGaps()
        Build()
        sJSSETALL(True)
        ' Class 2 is given number 3 and every reference follows it. ReNumClass must bring the
        ' number back to 2 in lessons, elective rows, NOKORI and the class grid.
        Class_Renamed(2).intNum = 3 : JUGYO(2).CRLT(0).intC = 3 : Sentaku(1).CRLT(2).intC = 3
        ' After renumbering, teacher 2's intRoom 3 is expected to become 0 while teacher 1 keeps
        ' 1.
        Teach(1).intRoom = 1 : Teach(2).intRoom = 3
        ReNumClass()
        Assert.Equal(2, Class_Renamed(2).intNum)
        Assert.Equal({2, 2}, {JUGYO(2).CRLT(0).intC, Sentaku(1).CRLT(2).intC})
        Assert.Equal({1, 0}, {Teach(1).intRoom, Teach(2).intRoom})
        Assert.Equal(2, NOKORI(1).intC)
        Assert.Equal(1, InClass2020(2).DDHH(3)(1).IntNumZero)
        Room(2).intNum = 4 : JUGYO(2).CRLT(0).intR = 4 : Sentaku(1).CRLT(2).intR = 4
        ' Class 2's intRoom 4 is expected to become 0 rather than follow room 4 to 2, while lesson
        ' 1's room 1 is kept.
        Class_Renamed(2).intRoom = 4 : Lesson(1).intRoom = 1
        ReNumRoom()
        Assert.Equal(2, Room(2).intNum)
        Assert.Equal({2, 2}, {JUGYO(2).CRLT(0).intR, Sentaku(1).CRLT(2).intR})
        Assert.Equal({0, 1}, {Class_Renamed(2).intRoom, Lesson(1).intRoom})
        Assert.Equal(1, InRoom2020(2).DDHH(3)(1).IntNumZero)
        ' Renumbering teacher 3 from 5 back to 3 updates elective row 1, and teacher 3's grid
        ' entry is still the elective.
        Teach(3).intNum = 5 : Sentaku(1).CRLT(1).intT = 5
        ReNumTeach()
        Assert.Equal({3, 3}, {Teach(3).intNum, Sentaku(1).CRLT(1).intT})
        Assert.Equal({1, 2, 2, 40}, E(InTeach2020(3).DDHH(3)(2)))
    End Sub

    <Fact>
    Public Sub RenumberSubjectsLessonsElectivesCloseGaps()
        Build()
        sJSSETALL(True)
        ' The other option lists are emptied so that only gintOPTKam is rewritten. Its rows hold
        ' -7, 7 and 1.
        gintOPTAfterCLMAX = 0 : gintOPTAfterTEMAX = 0 : wkAfterCLTEs = Nothing
        gintOPTKamMAX = 1 : ReDim gintOPTKam(3, 1)
        gintOPTKam(1, 1) = -7 : gintOPTKam(2, 1) = 7 : gintOPTKam(3, 1) = 1
        Lesson(2).intNum = 7 : JUGYO(2).CRLT(0).intL = 7 : JUGYO(3).CRLT(0).intL = 7
        ' Subject 7 becomes 2: the -7 becomes -2 and keeps its sign, the 7 becomes 2 and the 1 is
        ' left alone.
        ReNumLesson()
        Assert.Equal({2, 2, 2}, {Lesson(2).intNum, JUGYO(2).CRLT(0).intL, JUGYO(3).CRLT(0).intL})
        Assert.Equal({-2, 2, 1}, {gintOPTKam(1, 1), gintOPTKam(2, 1), gintOPTKam(3, 1)})
        Assert.Equal(3, E(InLesson2020(2).DDHH(4)(2))(0))
        JUGYO(3).intNum = 9
        ReNumJyugyo()
        Assert.Equal(3, JUGYO(3).intNum)
        Assert.Equal({3, 1, 1, 10}, E(InClass2020(1).DDHH(4)(2)))
        Sentaku(1).intNum = 6
        ReNumSentaku(gintSJyugyo)
        Assert.Equal(1, Sentaku(1).intNum)
        Assert.Equal({1, 1, 1, 30}, E(InClass2020(2).DDHH(3)(1)))
    End Sub

    <Fact>
    Public Sub RenumberKeepsEveryOldNumberWhenALargerOneComesFirst()
        Build()
        sJSSETALL(True)
        gintOPTKamMAX = 0 : gintOPTAfterCLMAX = 0 : gintOPTAfterTEMAX = 0 : wkAfterCLTEs = Nothing
        ' Class 1 gets 9, class 2 gets 7, and a lesson points at 9. Renumbering in table order
        ' maps 9 to 1 and 7 to 2, and the reference must end at 1 instead of being caught again
        ' when 7 is mapped. The same holds for rooms, subjects and teachers.
        Class_Renamed(1).intNum = 9 : Class_Renamed(2).intNum = 7 : JUGYO(2).CRLT(0).intC = 9
        ReNumClass()
        Room(1).intNum = 9 : Room(2).intNum = 7 : JUGYO(2).CRLT(0).intR = 9
        ReNumRoom()
        Lesson(1).intNum = 9 : Lesson(2).intNum = 7 : JUGYO(2).CRLT(0).intL = 9
        ReNumLesson()
        Teach(1).intNum = 9 : Teach(2).intNum = 7 : JUGYO(2).CRLT(0).intT = 9
        ReNumTeach()
        Assert.Equal({1, 1, 1, 1}, {JUGYO(2).CRLT(0).intC, JUGYO(2).CRLT(0).intR, JUGYO(2).CRLT(0).intL, JUGYO(2).CRLT(0).intT})
        'コマ表に古い番号 9 が残る選択授業
        gintSJyugyo = 2 : Sentaku(1).intNum = 9 : Sentaku(2).intNum = 7
        ' A cell is filled by hand with the old elective number 9, so ReNumSentaku meets a stale
        ' grid entry and must still produce 1 and 2.
        InClass2020(1).DDHH(3)(1).IntNumZero = 1
        InClass2020(1).DDHH(3)(1).IntNKJH_AR(1) = New tblNKJH With {.intNum = 9, .intKnum = 1, .intJnum = 1, .intHOPT = 30}
        ReNumSentaku(gintSJyugyo)
        Assert.Equal({1, 2}, {Sentaku(1).intNum, Sentaku(2).intNum})
    End Sub

    <Fact>
    Public Sub CheckLogsMissingTeacherAndClearsUnfixed()
        Build()
        ' The log box is cleared so the whole log text can be compared.
        fmLOG.Instance.Text1.Text = ""
        JUGYO(2).CRLT(0).intT = 0
        JUGYO(2).intDnum(1) = 5 : JUGYO(2).intHnum(1) = 1 : JUGYO(2).intNKJH(1).intHOPT = 20
        Sentaku(1).CRLT(1).intT = 0 : Sentaku(1).CRLT(2).intT = 0
        ' Lesson 2 has no teacher and is cleared completely, HOPT 20 included. Lesson 1's HOPT 10
        ' slots are unplaced while its HOPT 20 slot stays, and the elective keeps day 3.
        sJSoutALL()
        Assert.Equal("先生が未設定(空白)の授業があります（2行目： クラス=1B：教室=R2：科目=学活）" & vbCrLf &
                     "先生が未設定(空白)の選択合同展開ＴＴ授業があります（選択： クラス=1A：教室=R1：科目=国語）" & vbCrLf,
                     fmLOG.Instance.Text1.Text)
        Assert.Equal({1, 2}, {errJUGYO, errSJUGYO})
        Assert.Equal("1/10@0,0", Slots(JUGYO(2)))
        Assert.Equal("1/10@0,0 1/10@0,0 3/20@2,3", Slots(JUGYO(1)))
        Assert.Equal(3, Sentaku(1).intDnum(1))
        Assert.Equal({3, 2}, {gintKOMA, gintNOKORI})
        ' With gSPFlg = 1 the lesson error count is expected to be 0 while the elective count
        ' stays 2.
        gSPFlg = 1
        sJSoutALL()
        Assert.Equal({0, 2}, {errJUGYO, errSJUGYO})
    End Sub

    <Fact>
    Public Sub EditAtRemovesLessonsAndElectiveRowsByClass()
        Build()
        sJSSETALL(True)
        ' Removing class 2 deletes lesson 2 and moves lesson 3 down to index 2, while JUGYO keeps
        ' its length; one undo copy is recorded.
        JyugyoEditAt(Crlt(2, 0, 0, 0))
        Assert.Equal(2, gintJyugyo)
        Assert.Equal(4, JUGYO.Length)
        Assert.Equal({1, 2}, {JUGYO(2).CRLT(0).intC, JUGYO(2).CRLT(0).intL})
        Assert.Equal(1, ItteJ(0).intNum)
        ' Only row 2, the class 2 row, leaves the elective. The undo copy still holds that row,
        ' and row 1 with teacher 3 remains.
        SentakuEditAt(Crlt(2, 0, 0, 0))
        Assert.Equal(1, gintSJyugyo)
        Assert.Equal(2, CType(ItteS(1).objData, TblAllJYUGYO).CRLT(2).intC)
        Assert.Equal(1, Sentaku(1).intCRLTMAX)
        Assert.Equal(3, Sentaku(1).CRLT(1).intT)
        Assert.Equal(0, InClass2020(2).DDHH(3)(1).IntNumZero)
        Assert.Equal(1, InClass2020(1).DDHH(3)(1).IntNumZero)
        ' Removing teacher 3 removes the last row, so the whole elective goes and its class 1 cell
        ' empties. This is the second undo copy.
        SentakuEditAt(Crlt(0, 0, 0, 3))
        Assert.Equal(0, gintSJyugyo)
        Assert.Equal(0, InClass2020(1).DDHH(3)(1).IntNumZero)
        Assert.Equal(2, ItteS(0).intNum)
        '一手戻しの写しは行を外す前のもの
        Assert.Equal(3, CType(ItteS(2).objData, TblAllJYUGYO).CRLT(1).intT)
    End Sub

    <Fact>
    Public Sub SplitMovesRunToNewLesson()
        Build()
        Dim jj = 2, jn = 1
        ' Lesson 2 has a single slot and no run, so fJSplit returns 1 and leaves jj and gintJyugyo
        ' unchanged.
        Assert.Equal(1, fJSplit(jj, jn))
        Assert.Equal({2, 3}, {jj, gintJyugyo})
        ' For lesson 1, the day-1 Jnum 1 run moves to new lesson 4, which copies the teacher and
        ' numbers Knum from 1. Lesson 1 keeps only its HOPT 20 slot, now Jnum 1. jj and jn point
        ' at the new lesson, and JUGYO grows to 6.
        jj = 1
        Assert.Equal(0, fJSplit(jj, jn))
        Assert.Equal({4, 1, 4}, {jj, jn, gintJyugyo})
        Assert.Equal("1/10@1,1 1/10@1,2", Slots(JUGYO(4)))
        Assert.Equal({1, 2}, {JUGYO(4).intNKJH(1).intKnum, JUGYO(4).intNKJH(2).intKnum})
        Assert.Equal(1, JUGYO(4).CRLT(0).intT)
        Assert.Equal("1/20@2,3", Slots(JUGYO(1)))
        Assert.Equal(6, JUGYO.Length)
        Assert.Equal(1, ItteJ(0).intNum)
    End Sub

    <Fact>
    Public Sub Split2TakesOneSlotAndRebuildsRuns()
        Build()
        ' Lesson 1 is rebuilt with four chained slots at day 1 and one more at day 2.
        Lsn(JUGYO(1), 1, {1, 1, 10, 1, 1}, {2, 2, 10, 1, 2}, {3, 3, 10, 1, 3}, {4, 4, 10, 1, 4}, {5, 5, 10, 2, 1})
        Dim jj = 2, kn = 1
        Assert.Equal(1, fJSplit2(jj, kn))
        jj = 1
        ' The first slot moves into lesson 4. The remaining day-1 slots get HOPT 11, 12 and 13
        ' under Jnum 1, and the day-2 slot becomes Jnum 2 with HOPT 10.
        Assert.Equal(0, fJSplit2(jj, kn))
        Assert.Equal({4, 1}, {jj, kn})
        Assert.Equal("1/10@1,1", Slots(JUGYO(4)))
        Assert.Equal("1/11@1,2 1/12@1,3 1/13@1,4 2/10@2,1", Slots(JUGYO(1)))
    End Sub

    <Fact>
    Public Sub HomeroomChangeMovesHomeroomLessonsOnly()
        Build()
        sJSSETALL(True)
        ' Only lessons of subject 2 change teacher: lesson 3 goes from teacher 1 to 2 and lesson 2
        ' from 2 to 0, and the teacher grid follows. Lesson 1 keeps teacher 1.
        sSJTanninCHG(2, 2, 1)
        Assert.Equal({1, 0, 2}, {JUGYO(1).CRLT(0).intT, JUGYO(2).CRLT(0).intT, JUGYO(3).CRLT(0).intT})
        Assert.Equal(3, E(InTeach2020(2).DDHH(4)(2))(0))
        Assert.Equal(0, InTeach2020(1).DDHH(4)(2).IntNumZero)
        Assert.Equal({1, 1}, {ItteJ(0).intNum, ItteS(0).intNum})
    End Sub

    <Fact>
    Public Sub TeacherHoursCountByKind()
        Build()
        sJSSETALL(True)
        ' Recounts all hours, then returns teacher n's three Tjikan columns.
        Dim t = Function(n%) As Integer()
                    CountTjikan()
                    Return {Tjikan(n, 0), Tjikan(n, 1), Tjikan(n, 2)}
                End Function
        ' Teacher 1's 5 hours are lesson 1's three, lesson 3's one and elective row 2's one.
        ' Teacher 3's 2 come from elective row 1.
        Assert.Equal({5, 4, 1}, t(1))
        Assert.Equal({2, 2, 0}, t(3))
        ' gintLCNT = 1 takes one hour off the first column and empties the third. With both
        ' lessons marked intSpecialP and gintLSPCNT = 1, only 1 hour remains.
        gintLCNT = 1
        Assert.Equal({4, 4, 0}, t(1))
        JUGYO(1).intSpecialP = 1 : JUGYO(3).intSpecialP = 1
        gintLCNT = 0 : gintLSPCNT = 1
        Assert.Equal({1, 1, 0}, t(1))
        gintLCNT = 1 : gintLSPCNT = 0
        Assert.Equal({4, 4, 0}, t(1))
        gintLCNT = 0
        Assert.Equal({5, 4, 1}, t(1))
    End Sub

    <Fact>
    Public Sub UndoCopiesFollowFlagsAndLimit()
        Build()
        ' With undo off, or with BackFLG set, ReNumClass records no copy. With both cleared, each
        ' of the five undo lists records one.
        gintItteFLG = 0
        ReNumClass()
        Assert.Equal(0, ItteC(0).intNum)
        gintItteFLG = 1 : BackFLG = 1
        ReNumClass()
        Assert.Equal(0, ItteC(0).intNum)
        BackFLG = 0
        ReNumClass()
        Assert.Equal({1, 1, 1, 1, 1}, {ItteC(0).intNum, ItteC1(0).intNum, ItteJ(0).intNum, ItteS(0).intNum, ItteT(0).intNum})
        ' Changing JUGYO afterwards leaves the saved copy at day 1.
        Dim saved = CType(ItteJ(1).objData, TblAllJYUGYO())
        JUGYO(1).intDnum(1) = 5
        Assert.Equal(1, saved(1).intDnum(1))
        ' With the limit at 2, two more copies keep the count at 2, and ItteJ(1) and ItteJ(2) hold
        ' numbers 1 and 2.
        ItteJMAX = 2
        sItteJ(1) : sItteJ(2)
        Assert.Equal({2, 1, 2}, {ItteJ(0).intNum, ItteJ(1).intNum, ItteJ(2).intNum})
    End Sub

End Class
