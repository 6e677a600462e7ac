''' <summary>
''' Exercises shared helper routines against globals reset by Fresh: option mask strings, day and
''' hour tables, option sets kept in settings, guide and help boxes, path and text helpers,
''' generated classes and rooms, colours, cell lookups, labels, sort keys, and counting and
''' clearing. Build adds to blank tables one lesson and one elective with two rows that mark
''' different slots; the lookup, label and clearing tests use them. Boxes are answered through
''' AnswerNext, whose returned list collects their titles.
''' </summary>
Public Class RoutineTests

    '授業1件と選択1件 (行1 はコマ1と2、行2 はコマ2だけ)
    Private Sub Build()
        Fresh()
        gintClass = 3 : ReDim Class_Renamed(3) : InitTbClass(Class_Renamed) : gintRoom = 7 : ReDim Room(7) : InitTbClass(Room)
        gintLesson = 8 : ReDim Lesson(8) : InitTbLesson(Lesson) : gintTeach = 9 : ReDim Teach(9) : InitTbTeach(Teach)
        gintJyugyo = 1 : ReDim JUGYO(2) : InitTbJYUGYO(JUGYO)
        JUGYO(1).CRLT(0) = New ClassRoomSlot With {.intC = 1, .intR = 1, .intL = 1, .intT = 1}
        gintSJyugyo = 1 : ReDim Sentaku(2) : InitTbGOUDO(Sentaku)
        Sentaku(1).intCRLTMAX = 2
        ' The rows use numbers distinct from lesson 1's (class 2, room 5, subject 6, teacher 4 and
        ' class 3, room 7, subject 8, teacher 9), so each lookup shows which row it came from.
        Sentaku(1).CRLT(1) = New ClassRoomSlot With {.intC = 2, .intR = 5, .intL = 6, .intT = 4, .jFlg = "○○".ToCharArray}
        Sentaku(1).CRLT(2) = New ClassRoomSlot With {.intC = 3, .intR = 7, .intL = 8, .intT = 9, .jFlg = "×○".ToCharArray}
    End Sub

    <Fact>
    Public Sub MaskStringsRoundTripAndTailWins()
        Fresh(1, 2)
        Dim t As New NameTable(True)
        t.iNM(1, 2) = 7 : t.iNM(0, 16) = 9
        ' The string is expected to be the same whether built from the table or from its iNM
        ' array, and fstriNMExpand restores both values.
        Dim s As String = fstriNMComp(t)
        Assert.Equal(s, fstriNMComp(t.iNM))
        Dim e = fstriNMExpand(s)
        Assert.Equal({7, 9}, {e.iNM(1, 2), e.iNM(0, 16)})
        ' The first 14 characters of s followed by a different tail are expected to set (0, 0) to
        ' 5, so the tail decides over the head.
        Assert.Equal(5, fstriNMExpand(Left(s, 14) & "CJ05" & New String("0"c, 32)).iNM(0, 0))
        ' A short string with a stray character is expected to read 12 into (0, 0) and leave (0,
        ' 1) at 0.
        e = fstriNMExpand("12x")
        Assert.Equal({12, 0}, {e.iNM(0, 0), e.iNM(0, 1)})
    End Sub

    <Fact>
    Public Sub DayAndHourTablesGrowPast14And16()
        ' 20 days and 18 hours go past the sizes the test name gives. gstrDay grows to 21 entries
        ' (0 to 20) and gstrHour to 19.
        Fresh(20, 18)
        gintMASK.iNM(4, 5) = 3
        InitDayAndHour()
        Assert.Equal({20, 21, 21, 19}, {gintobiNum.GetUpperBound(0), gintobiNum.GetUpperBound(1), gstrDay.Length, gstrHour.Length})
        '曜日・時限の表は広がっても中身を残す
        Assert.Equal({3, 20, 18}, {gintMASK.iNM(4, 5), gintMASK.iNM.GetUpperBound(0), gintMASK.iNM.GetUpperBound(1)})
        ' With only 5 days, the second bound of gintobiNum is 19 instead of 21, so that bound
        ' depends on the day count.
        Fresh(5, 18)
        InitDayAndHour()
        Assert.Equal(19, gintobiNum.GetUpperBound(1))
    End Sub

    <Fact>
    Public Sub NamedOptionSetIsSavedReadAndCopied()
        Fresh()
        gstrOptReg = "A" : gintSIKO = 7 : gintOPTMAX = 3 : gintOSIDASIRoom = 0
        gintMASK.iNM(1, 1) = 1 : gintMASK.iNM(2, 2) = 1 : gintMASK.iNM(4, 5) = 3
        ' Under option set A the values are stored and then read back after being cleared; SIKO is
        ' also written under OPTION.
        subSetOptReg()
        Assert.Equal(3, gintMASK.iNM(4, 5))
        gintSIKO = 0 : gintOPTMAX = 0 : gintMASK = New NameTable(True)
        subGetOptReg()
        Assert.Equal(New Integer() {7, 3, 0}, {gintSIKO, gintOPTMAX, gintOSIDASIRoom})
        Assert.Equal({1, 1, 3}, {gintMASK.iNM(1, 1), gintMASK.iNM(2, 2), gintMASK.iNM(4, 5)})
        Assert.Equal("7", GetSetting("solvaNexT", "OPTION", "SIKO"))
        ' Reading set B, which was never saved, keeps SIKO at 7 but gives gintOSIDASIRoom 1.
        gstrOptReg = "B"
        subGetOptReg()
        Assert.Equal(New Integer() {7, 1}, {gintSIKO, gintOSIDASIRoom})
        gstrOptReg = ""
    End Sub

    <Fact>
    Public Sub OptionsOffNegateOrClear()
        Fresh()
        gstrOptReg = "" : gintOPTMAX = 3 : gintOPTREN = -2 : gintONAJI = 1 : gintSIKO = 4
        SaveSetting("solvaNexT", "OPTION", "TEIAN", "2")
        ' Expected: the positive gintOPTMAX 3 becomes -3, the already negative gintOPTREN stays
        ' -2, gintONAJI is cleared, gintSIKO stays 4, TEIAN 2 is read from settings and
        ' gintOSIDASIRoom becomes 1.
        subGetOptOFF()
        Assert.Equal(New Integer() {-3, -2, 0, 4, 2, 1}, {gintOPTMAX, gintOPTREN, gintONAJI, gintSIKO, gintTEIAN, gintOSIDASIRoom})
        Assert.Equal("全解除", gstrOptionSettei)
    End Sub

    <Fact>
    Public Sub RatioPairsSaveAndLoad()
        Fresh()
        gintAtoBMAX = 2 : gstrAtoB(1, 1) = "a" : gstrAtoB(1, 2) = "b" : gstrAtoB(2, 1) = "c" : gstrAtoB(2, 2) = Nothing
        sJIDSave()
        ' The values changed after saving show what loading restores: the count and pairs come
        ' back, the Nothing value returns as an empty string, and row 3, set after saving, is
        ' Nothing again.
        gintAtoBMAX = 0 : gstrAtoB(1, 1) = "x" : gstrAtoB(3, 1) = "z"
        sJIDLoad()
        Assert.Equal({"2", "a", "b", "c", "", Nothing}, {CStr(gintAtoBMAX), gstrAtoB(1, 1), gstrAtoB(1, 2), gstrAtoB(2, 1), gstrAtoB(2, 2), gstrAtoB(3, 1)})
    End Sub

    <Fact>
    Public Sub EmptyGuideMessageKeepsTheFlag()
        Fresh()
        gintGuideFLG = 1 : gintGuideNum = 0 : gstrGuideMES(1) = ""
        Dim titles = AnswerNext(DialogResult.OK)
        subGuideMES()
        Assert.Equal({"ガイドメッセージ"}, titles.ToArray)
        ' Expects gintGuideNum to move to 1 and the flag to stay 1, though the message is empty.
        Assert.Equal({1, 1}, {gintGuideFLG, gintGuideNum})
        gintGuideFLG = 0
    End Sub

    <Fact>
    Public Sub HelpGuideMissingOrUnopenable()
        Fresh()
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' The new empty folder has no guide file, so subHELPOpen shows one box and leaves PRCHelp
        ' as the marker.
        gstrAplPath = dir : GstrNameOfHelpP = ""
        Dim mark As New Process : PRCHelp = mark
        Dim titles = AnswerNext(DialogResult.OK)
        subHELPOpen("")
        Assert.Single(titles)
        Assert.Same(mark, PRCHelp)
        ' Once the file exists, PRCHelp no longer holds the marker, and PINFHelp points at the
        ' file inside the folder.
        File.WriteAllText(Path.Combine(dir, "詳細ガイド.pdf"), "x")
        subHELPOpen("")
        Assert.NotSame(mark, PRCHelp)
        '開けなかったときだけ2つ目の箱が出て PRCHelp が空になる
        Assert.Equal(PRCHelp Is Nothing, titles.Count = 2)
        Assert.Equal(dir & "\詳細ガイド.pdf", PINFHelp.FileName)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub PathsAndText()
        Fresh()
        Dim p = "", f = ""
        ' A path with a folder splits after its last backslash; a bare name gets the current
        ' directory plus a backslash.
        SeparatePathAndFile("C:\a\b.txt", p, f)
        Assert.Equal({"C:\a\", "b.txt"}, {p, f})
        SeparatePathAndFile("ab.txt", p, f)
        Assert.Equal({CurDir() & "\", "ab.txt"}, {p, f})
        ' fsMTrim removes full-width and half-width spaces, including those inside the text.
        ' fSTRNW widens to full-width and pads to 4 with full-width spaces.
        Assert.Equal({"ab", "", "ａｂ　　"}, {fsMTrim("　a b "), fsMTrim("  "), fSTRNW("ab", 4)})
    End Sub

    <Fact>
    Public Sub OldOptionStringsDecode()
        Fresh()
        Dim t As New NameTable(True)
        For m = 1 To 8 : t.iNM(1, m) = 5 : t.iNM(2, m) = 5 : Next
        ' With the last argument 1, row 1 is expected to take the eight listed values, and row 2,
        ' column 1 drops from 5 to 0.
        subiddOptSet(t, "0K9FS x", 1)
        Assert.Equal({0, 90, 1, 50, 52, 0, 5, 0}, Enumerable.Range(1, 8).Select(Function(m) t.iNM(1, m)).ToArray)
        Assert.Equal(0, t.iNM(2, 1))
        subiddOptSet(t, "000FS", 0)
        Assert.Equal({1, 1}, {t.iNM(1, 4), t.iNM(1, 5)})
        Dim a(12, 8) As Integer
        a(1, 1) = 5
        ' The plain-array form keeps (1, 1) at 5 and sets (1, 2) to 52.
        subiddOptSetS(a, "KS", 1)
        Assert.Equal({5, 52}, {a(1, 1), a(1, 2)})
    End Sub

    <Fact>
    Public Sub ClassesAndRoomsAreGenerated()
        Fresh()
        ' Two grades of two classes make four classes, each with its own room. Room 4 carries the
        ' full name, a short form and a grade attribute.
        subMakeClassRoom(2, 2, "年", 1, 4, False)
        Assert.Equal({4, 4}, {gintClass, gintRoom})
        Assert.Equal({"１年Ａ", "１年Ｂ", "２年Ａ", "２年Ｂ"}, Class_Renamed.Skip(1).Select(Function(c) c.strName).ToArray)
        Assert.Equal({"２年Ｂ", "2B", "２年"}, {Room(4).strName, Room(4).strName2, Room(4).strZoku1})
        '後から足すと、前のクラスとそのコマ表は残る
        InClass2020(1).DDHH(1)(1).IntNumZero = 1
        ' Classes 1 to 4 and their grid are kept, six classes are appended (4 to 10), and rooms
        ' stay at 4.
        subMakeClassRoomTK(0, 1, "-", 2, 3, True, False)
        Assert.Equal({10, 4}, {gintClass, gintRoom})
        Assert.Equal("１年Ａ", Class_Renamed(1).strName)
        Assert.Equal(1, InClass2020(1).DDHH(1)(1).IntNumZero)
        Assert.Equal({"M一-1一", "中１年"}, {Class_Renamed(5).strName, Class_Renamed(5).strZoku1})
        Assert.Equal({"三-1一", "高３年"}, {Class_Renamed(10).strName, Class_Renamed(10).strZoku1})
        '教室も作るときは、クラスと教室の数が違っても、一緒に作った教室を指す
        subMakeClassRoomTK(0, 1, "-", 2, 3, True)
        ' This call adds classes 11 to 16 and rooms 5 to 10. Class 11 points to room 5 and class
        ' 16 to room 10.
        Assert.Equal({16, 10, 5, 10}, {gintClass, gintRoom, Class_Renamed(11).intRoom, Class_Renamed(16).intRoom})
        subMakeClassRoom(1, 1, "年", 1, 4, False)
        ' A later class 17 points to room 11, the next room made.
        Assert.Equal(11, Class_Renamed(17).intRoom)
    End Sub

    Private Function TblColour(ByVal i As Integer) As Integer
        Return glngColorTBL(i)
    End Function

    <Fact>
    Public Sub ColoursByGradeAttributeOrInitial()
        Build()
        ' Class 1 takes a grade colour from its attribute, while classes 2 and 3 get table colours
        ' 1 and 2.
        Class_Renamed(1).strZoku1 = "中１年" : Class_Renamed(2).strName = "A1" : Class_Renamed(3).strName = "B1"
        subColCset()
        Assert.Equal({glngNENColor(7), TblColour(1), TblColour(2)}, {Class_Renamed(1).lngColor, Class_Renamed(2).lngColor, Class_Renamed(3).lngColor})
        ' A colour is shared only with the previous room of the same name: A, A, B, A gives
        ' indices 1, 1, 2, 3.
        Room(1).strName = "A" : Room(2).strName = "A" : Room(3).strName = "B" : Room(4).strName = "A"
        subColRset()
        Assert.Equal({TblColour(1), TblColour(1), TblColour(2), TblColour(3)}, {Room(1).lngColor, Room(2).lngColor, Room(3).lngColor, Room(4).lngColor})
        ' Room 1, now with an attribute, gets grade colour 16, and room 2 moves to index 1.
        Room(1).strZoku1 = "ほか"
        subColCRset()
        Assert.Equal({TblColour(2), glngNENColor(16), TblColour(1)}, {Class_Renamed(3).lngColor, Room(1).lngColor, Room(2).lngColor})
        ' Lessons 1 and 3 share index 1 through the same attribute even with lesson 2 between
        ' them. Lesson 4, which has only a name, gets 3.
        Lesson(1).strZoku2 = "文 " : Lesson(2).strZoku2 = "理" : Lesson(3).strZoku2 = "文 " : Lesson(4).strName = "体"
        subColLset()
        Assert.Equal({TblColour(1), TblColour(2), TblColour(1), TblColour(3)}, {Lesson(1).lngColor, Lesson(2).lngColor, Lesson(3).lngColor, Lesson(4).lngColor})
        ' Teachers 2 and 3 share index 1 because their attributes match once trimmed; teacher 1
        ' gets 2.
        Teach(1).strName = "佐" : Teach(2).strZoku2 = "国 " : Teach(3).strZoku2 = " 国"
        subColTset()
        Assert.Equal({TblColour(2), TblColour(1), TblColour(1)}, {Teach(1).lngColor, Teach(2).lngColor, Teach(3).lngColor})
    End Sub

    <Fact>
    Public Sub CellLookupsAndRecentList()
        Build()
        Dim cell As New tblINDH2020 : cell.Initialize() : cell.IntNumZero = 2
        cell.IntNKJH_AR(1) = New tblNKJH With {.intNum = 1}
        cell.IntNKJH_AR(2) = New tblNKJH With {.intNum = 1, .intKnum = 1, .intHOPT = 30}
        Dim l(8) As Integer, c, r, ll, jj, ss As Integer, t = 4
        ' With the elective second, mode 1 for teacher 4 returns 1. With only the elective, mode 3
        ' for class 2 returns 4.
        Assert.Equal(1, subiCTNSet(cell, Nothing, 1, c, r, ll, t, jj, ss, l))
        cell.IntNumZero = 1 : cell.IntNKJH_AR(1) = cell.IntNKJH_AR(2)
        c = 2 : t = 0
        Assert.Equal(4, subiCTNSet(cell, Nothing, 3, c, r, ll, t, jj, ss))
        r = 7 '行2 はコマ1に加わらない
        Assert.Equal(0, subiCTNSet(cell, Nothing, 4, c, r, ll, t, jj, ss))
        '後ろの普通の授業が先に読まれても、選択の行は入ってきた先生・クラス・教室で探す
        cell.IntNumZero = 2 : cell.IntNKJH_AR(2) = New tblNKJH With {.intNum = 1}
        Dim rooms(2, 9) As Integer
        ' Even when the plain lesson comes first, teacher 4, class 2 and room 5 are all expected
        ' to find elective row 1.
        Dim q = Function(m%, c0%, r0%, t0%) subiCTNSet(cell, rooms, m, c0, r0, ll, t0, jj, ss)
        Assert.Equal({2, 4, 4}, {q(1, 0, 0, 4), q(3, 2, 0, 0), q(4, 0, 5, 0)})
        For Each v In {7, 3, 5, 0, 7} : subiCTNINC(v, l) : Next
        Assert.Equal({7, 5, 3, 1, 2, 0}, l.Skip(1).Take(6).ToArray)
        Assert.Equal({1, 6, 0}, {intLLgetin(1, 0, 1, 1, 1, 1), intLLgetin(1, 30, 2, 1, 4, 4), intLLgetin(1, 30, 1, 1, 2, 7)})
        Assert.Equal({1, 3, 0}, {intCCgetin(1, 29, 1, 1, 0, 0), intCCgetin(1, 30, 2, 1, 3, 8), intCCgetin(1, 30, 1, 1, 1, 2)})
    End Sub

    Private Function OneLine(ByVal o As Object) As String
        ' Joins the lines with | so that a multi-line label compares as one string.
        Return CStr(o).Replace(vbCrLf, "|")
    End Function

    <Fact>
    Public Sub LabelsForElectivesClassesRoomsTeachers()
        Build()
        Sentaku(1).strName = " 選択 " : Sentaku(1).CRLT(2).intT = 4
        Lesson(6).strName = "数学A" : Lesson(8).strName = "数学" : Lesson(6).strName1 = "国" : Lesson(8).strName1 = "数"
        Dim names As New List(Of String)
        ' gintSSName is the loop variable, so each pass sets the global naming mode to 1, 2 and
        ' then 0 before fstrSSName runs.
        For Each gintSSName In {1, 2, 0} : names.Add(fstrSSName(1, 2, 4, 0, 0)) : Next
        ' Mode 1 gives the first subject's name, mode 2 joins the short names with 、, and mode 0
        ' gives the trimmed elective name.
        Assert.Equal({"数学A", "国、数", "選択"}, names)
        Assert.Equal("ｸﾗｽ:|担任設定なし", OneLine(fstrCCOpt(1)))
        Class_Renamed(1).strZoku3 = "山田" : Class_Renamed(1).strsCHOOL = "　中" : Class_Renamed(1).intSpecialP = 1
        Assert.Equal("ｸﾗｽ:|担任 山田|学校区分 中|休暇設定用クラス", OneLine(fstrCCOpt(1)))
        Room(2).strName = "R" : Room(2).intLEN = 2
        ' Class 4 is beyond gintClass 3 and yields an empty label.
        Assert.Equal({"", "教室:R、同時収容数 2"}, {CStr(fstrCCOpt(4)), CStr(fstrRROpt(2))})
        Teach(1).strZoku6 = "国語" : Teach(1).optRENZOK = 1 : Teach(1).optMAX = 5
        Assert.Equal("先生:|国語、連続可|上限 5時間/日|昼休みで区切る", OneLine(fstrTTOpt(1)))
    End Sub

    Private Function Rows(ByVal num As Integer, ParamArray t() As Integer) As TblAllJYUGYO
        ' Builds an elective numbered num whose rows hold the given teachers, in order, from row
        ' 1.
        Dim s As New TblAllJYUGYO : s.Initialize() : s.intNum = num : s.intCRLTMAX = t.Length
        For i = 1 To t.Length : s.CRLT(i).intT = t(i - 1) : Next
        Return s
    End Function

    <Fact>
    Public Sub SortKeysDuplicatesHomeroomsAndSequence()
        Build()
        Assert.Equal({1, 0, 1}, {funSComp(Rows(1, 5, 3), Rows(2, 3), 1), funSComp(Rows(1, 3, 5), Rows(2, 3, 7), 1), funSComp(Rows(2, 5, 3, 5), Rows(1, 3, 5), 1)})
        Dim a As Object = New Integer() {0, 3, 5, 3, 0}
        sDBLCheck(a)
        Assert.Equal({2, 3, 5, 0, 0}, CType(a, Integer()))
        Teach(3).intRoom = 2 : Teach(3).strName = " 佐藤 " : Teach(7).intRoom = 2 : Teach(7).strName = "鈴木"
        Class_Renamed(2).strZoku3 = "前" : Class_Renamed(1).strZoku3 = "前"
        ' Class 2 collects the trimmed names of the teachers whose intRoom is 2; class 1, with
        ' none, is cleared.
        sTanninSet(2) : sTanninSet(1)
        Assert.Equal({"佐藤、鈴木", ""}, {Class_Renamed(2).strZoku3, Class_Renamed(1).strZoku3})
        JUGYO(1).CRLT(0).intL = 6 : Sentaku(1).CRLT(2).intL = 6
        ' intSQ is expected to run 1, 2, 3 across lesson 1 and then the elective rows.
        sLessonSQSet()
        Assert.Equal({1, 2, 3}, {JUGYO(1).CRLT(0).intSQ, Sentaku(1).CRLT(1).intSQ, Sentaku(1).CRLT(2).intSQ})
    End Sub

    <Fact>
    Public Sub CountingClearingAndRanges()
        Build()
        gintSJyugyo = 2
        ' Lesson 1 gets three slots with a day on the first only. With the partly placed
        ' electives, four slots count as placed and one as unplaced.
        JUGYO(1).numMAX = 3 : JUGYO(1).intDnum(1) = 2 : JUGYO(1).intNKJH(1).intHOPT = 20
        JUGYO(1).intNKJH(2) = New tblNKJH With {.intKnum = 2, .intJnum = 1}
        JUGYO(1).intNKJH(3) = New tblNKJH With {.intKnum = 3, .intJnum = 3}
        Sentaku(1).numMAX = 1 : Sentaku(1).intHnum(1) = 3 : Sentaku(2).numMAX = 1 : Sentaku(2).intDnum(1) = 4
        sCountKOMA()
        Assert.Equal({4, 1}, {gintKOMA, gintNOKORI})
        JUGYO(1).CRLT(0).intR = 5 : Sentaku(1).CRLT(0) = Sentaku(1).CRLT(1) : NOKORI(1).CRLT = Sentaku(1).CRLT(1)
        ' Class and lesson references are cleared in lessons, elective rows and NOKORI, while
        ' rooms and teachers stay. The placements of lesson 1 and elective 1 are cleared too, but
        ' elective 2 keeps day 4.
        ERASE_BY_CRLT(True, False, True, False)
        Dim J1 = JUGYO(1).CRLT(0)
        Assert.Equal({0, 5, 0, 1, 0, 5, 0, 4}, {J1.intC, J1.intR, J1.intL, J1.intT, Sentaku(1).CRLT(0).intC, Sentaku(1).CRLT(0).intR, NOKORI(1).CRLT.intL, NOKORI(1).CRLT.intT})
        Assert.Equal({0, 0, 4}, {JUGYO(1).intDnum(1), Sentaku(1).intHnum(1), Sentaku(2).intDnum(1)})
        ' Lesson 1 is emptied completely, while elective 2 keeps its day and loses its slot count.
        sJSoutAllZ()
        Assert.Equal({0, 0, 0, 4, 0}, {gintKOMA, JUGYO(1).numMAX, JUGYO(1).intNKJH(1).intHOPT, Sentaku(2).intDnum(1), Sentaku(2).numMAX})
        gintOPTKamMAX = 1 : gintOPTKam = New Integer(3, 1) {{0, 0}, {0, 9}, {0, 8}, {0, -1}}
        gintOPTAfterCLMAX = 0 : gintOPTAfterTEMAX = 2 : gintOPTAfterTEs = New Integer(3, 1) {{0, 0}, {0, 9}, {0, 9}, {0, 9}}
        ' Subject 9 is beyond gintLesson 8, and the gintOPTKam entry holding it is expected to
        ' become 0 while 8 and -1 stay. gintOPTAfterTEs(3, 1) also drops to 0.
        VerifyOPTs_Lessons()
        Assert.Equal({0, 8, -1, 0}, {gintOPTKam(1, 1), gintOPTKam(2, 1), gintOPTKam(3, 1), gintOPTAfterTEs(3, 1)})
        gintOPTKamMAX = 0 : gintOPTAfterTEMAX = 0
        Dim add(1) As TblAllJYUGYO : InitTbJYUGYO(add)
        add(0).strName = "x" : add(1).strName = "y" : add(1).intDnum(1) = 3 : add(1).intNKJH(1).intKnum = 1
        ' Both entries are appended as JUGYO(2) and JUGYO(3), the array grows to 5 and gintJyugyo
        ' stays 1. The later change to add does not reach JUGYO(3).
        AddJyuGyoRange(add, 2)
        add(1).intNKJH(1).intKnum = 9
        Assert.Equal({"x", "y"}, {JUGYO(2).strName, JUGYO(3).strName})
        Assert.Equal({3, 1, 1, 5}, {JUGYO(3).intDnum(1), JUGYO(3).intNKJH(1).intKnum, gintJyugyo, JUGYO.Length})
    End Sub

End Class
