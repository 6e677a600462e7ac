''' <summary>
''' Builds a small timetable in the global tables, saves it through Save As, resets the tables and
''' reads the file back, checking each table and the rebuilt slot grids. Other cases check that a
''' damaged or missing file is refused with one error box each, and that an old section-based file
''' is read whole or by chosen sections. They also check which windows open after loading, depending
''' on the file state. Dialog answers are queued in advance with AnswerNext.
''' </summary>
Public Class DataFileTests

    '２クラス、２先生、３科目、授業２つ (うち一つは２時間続き)、選択授業１つ (２行)
    Private Sub MakeTimetable()
        Fresh()
        gintKihon.Initialize()
        gstrDay(1) = "月" : gstrDay(2) = "火" : gstrHour(1) = "1"
        gintClass = 2 : ReDim Class_Renamed(2) : InitTbClass(Class_Renamed)
        Class_Renamed(1).strName = "１年１組" : Class_Renamed(1).strZoku1 = "１年" : Class_Renamed(1).intNum = 1
        Class_Renamed(2).strName = "２年１組" : Class_Renamed(2).strZoku1 = "２年" : Class_Renamed(2).intNum = 2
        ' A distinctive value, checked again after the file is read back.
        Class_Renamed(2).iOPT.iNM(2, 3) = 90
        gintRoom = 1 : ReDim Room(1) : InitTbClass(Room) : Room(1).strName = "理科室" : Room(1).intNum = 1
        gintLesson = 3 : ReDim Lesson(3) : InitTbLesson(Lesson)
        Lesson(1).strName = "国語" : Lesson(2).strName = "数学" : Lesson(3).strName = "学活"
        gintTeach = 2 : ReDim Teach(2) : InitTbTeach(Teach)
        Teach(1).strName = "山田" : Teach(1).optMAX = 4 : Teach(2).strName = "佐藤" : Teach(2).intRoom = 1
        gintJyugyo = 2 : ReDim JUGYO(3) : InitTbJYUGYO(JUGYO)
        With JUGYO(1)
            .CRLT(0).intC = 1 : .CRLT(0).intR = 1 : .CRLT(0).intL = 1 : .CRLT(0).intT = 1
            .numMAX = 2
            ' Both slots of lesson 1 are on day 1, hours 2 and 3. intHOPT 20, below 29, marks an
            ' ordinary lesson.
            .intNKJH(1).intKnum = 1 : .intNKJH(1).intJnum = 1 : .intNKJH(1).intHOPT = 20
            .intNKJH(2).intKnum = 2 : .intNKJH(2).intJnum = 1 : .intNKJH(2).intHOPT = 20
            .intDnum(1) = 1 : .intHnum(1) = 2 : .intDnum(2) = 1 : .intHnum(2) = 3
            .AvailableDays = {1, 2}
        End With
        With JUGYO(2)
            .CRLT(0).intC = 2 : .CRLT(0).intR = 1 : .CRLT(0).intL = 3 : .CRLT(0).intT = 2
            ' No day is set for this slot, so it stays unplaced. This is the 1 expected in NOKORI
            ' and in the report.
            .numMAX = 1 : .intNKJH(1).intKnum = 1 : .intNKJH(1).intJnum = 1 : .intNKJH(1).intHOPT = 10
        End With
        gintSJyugyo = 1 : ReDim Sentaku(2) : InitTbGOUDO(Sentaku)
        With Sentaku(1)
            .strName = "選択Ａ" : .intCRLTMAX = 2 : .numMAX = 1
            ' intHOPT 40 marks the elective. Its one slot is on day 2, hour 1.
            .intNKJH(1).intKnum = 1 : .intNKJH(1).intJnum = 1 : .intNKJH(1).intHOPT = 40
            .intDnum(1) = 2 : .intHnum(1) = 1
            .CRLT(1).intC = 1 : .CRLT(1).intR = 1 : .CRLT(1).intL = 2 : .CRLT(1).intT = 1 : .CRLT(1).jFlg = "○".ToCharArray
            .CRLT(2).intC = 2 : .CRLT(2).intR = 1 : .CRLT(2).intL = 2 : .CRLT(2).intT = 2 : .CRLT(2).jFlg = "○".ToCharArray
        End With
        gintOPTKamMAX = 1 : ReDim gintOPTKam(3, 1) : gintOPTKam(1, 1) = -2 : gintOPTKam(2, 1) = 1 : gintOPTKam(3, 1) = 3
        GintFileState = 1
    End Sub

    <Fact>
    Public Sub SaveAsWritesAFileThatReadsBack()
        MakeTimetable()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "jikanwari_test.idex")
        File.Delete(strFile)
        gstrDataPathName = Path.GetTempPath() : gstrDataFileName = "jikanwari_test.ide"
        gintUpdateFlg = 1
        ' True takes the dialog path, and AnswerNext queues OK for that dialog.
        Printing.GBolTextFile = True
        AnswerNext(DialogResult.OK)
        mdi2020.Instance.menuSaveAs_Click(mdi2020.Instance, EventArgs.Empty)
        Assert.True(File.Exists(strFile))
        Assert.Equal(strFile, gstrDESTPATH)
        Assert.Equal("jikanwari_test.idex", gstrDataFileName)
        Assert.Equal(0, gintUpdateFlg)
        Assert.Equal(strFile, GetSetting("solvaNexT", "Recent", "1", ""))
        Assert.Equal(strFile, mdi2020.Instance.menuFile.DropDownItems(11).Text)

        Dim oldJ = JUGYO(1), oldS = Sentaku(1), oldT = Teach(1)
        ' gintDay is changed and the tables are reset first, so every value checked below has to
        ' come from the file.
        gintDay = 1 : subInitTBL()
        Assert.Equal(0, funGetIdeFile(strFile))
        Assert.Equal(5, gintDay)
        Assert.Equal("火", gstrDay(2))
        Assert.Equal(2, gintClass)
        Assert.Equal("２年１組", Class_Renamed(2).strName)
        Assert.Equal(90, Class_Renamed(2).iOPT.iNM(2, 3))
        Assert.Equal(oldT, Teach(1))
        Assert.Equal(1, Teach(2).intRoom)
        Assert.Equal(2, gintJyugyo)
        Assert.Equal(oldJ.intDnum, JUGYO(1).intDnum)
        Assert.Equal(oldJ.intHnum, JUGYO(1).intHnum)
        Assert.Equal(oldJ.intNKJH, JUGYO(1).intNKJH)
        Assert.Equal(oldJ.CRLT(0), JUGYO(1).CRLT(0))
        Assert.Equal(New Integer() {1, 2}, JUGYO(1).AvailableDays)
        Assert.Equal(2, Sentaku(1).intCRLTMAX)
        Assert.Equal(oldS.CRLT(2).intT, Sentaku(1).CRLT(2).intT)
        Assert.Equal("○", New String(Sentaku(1).CRLT(2).jFlg))
        Assert.Equal(-2, gintOPTKam(1, 1))
        Assert.Equal(1, GintFileState)
        '読んだあとコマ表も作り直されている
        Assert.Equal(1, InClass2020(1).DDHH(1)(3).IntNumZero)
        Assert.Equal(1, InTeach2020(2).DDHH(2)(1).IntNumZero)
        Assert.Equal(1, NOKORI(0).intNum)

        '取り消せば何も書かない
        File.Delete(strFile)
        AnswerNext(DialogResult.Cancel)
        mdi2020.Instance.menuSaveAs_Click(mdi2020.Instance, EventArgs.Empty)
        Assert.False(File.Exists(strFile))
    End Sub

    <Fact>
    Public Sub MissingOrBrokenFileIsRefused()
        Fresh()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "broken_test.ide")
        ' The file ends right after a DAY field holding x.
        File.WriteAllText(strFile, "IDE" & vbLf & "STATE" & vbTab & "1" & vbLf & "DAY" & vbTab & "x")
        Dim titles = AnswerNext(DialogResult.OK)
        Assert.NotEqual(0, funGetIdeFile(strFile))
        Assert.NotEqual(0, funGetIdeFile(strFile & ".none"))
        ' Each refused file shows exactly one box titled エラーメッセージ, and AnswerNext returns the
        ' titles it saw.
        Assert.Equal(New String() {"エラーメッセージ", "エラーメッセージ"}, titles.ToArray)
    End Sub

    <Fact>
    Public Sub OldIddFileIsReadBySection()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "old_test.idd")
        ' A 96-character condition string, the same length as the all-zero one given to the second
        ' class.
        Dim opt As String = "1111" & New String("0"c, 4) & "K1S1" & New String("0"c, 84)
        ' Classes and rooms share the [C] section and are told apart by the first field, C or R.
        File.WriteAllLines(strFile, {"[H]", "5,6", "[C]", "C,１年１組,１年," & opt, "R,理科室,," & opt, "C,１年２組,１年," & New String("0"c, 96), "[L]", "国語", "[T]", "山田,1",
                                     "[J]", "1,1,1,1,2," & New String("0"c, 9) & "S" & New String("0"c, 86), "[S]", "選択,1,1:1:1:1,1:1:1:1"})
        Fresh(3, 3)
        ' The letters choose which sections to read, and HCLTSJ takes all six.
        Assert.Equal(0, subGetiddFILE(strFile, "HCLTSJ"))
        Assert.Equal(6, gintHour)
        Assert.Equal("月", gstrDay(1))
        Assert.Equal(2, gintClass)
        Assert.Equal(1, gintRoom)
        'クラスと教室はそれぞれの条件を持つ
        Assert.Equal({90, 90, 0}, {Class_Renamed(1).iOPT.iNM(2, 1), Room(1).iOPT.iNM(2, 1), Class_Renamed(2).iOPT.iNM(2, 1)})
        Assert.Equal(1, Class_Renamed(1).iOPT.iNM(2, 3))
        Assert.Equal(1, Teach(1).intRoom)
        Assert.Equal(2, JUGYO(1).numMAX)
        Assert.Equal(2, JUGYO(1).intDnum(1))
        Assert.Equal(2, JUGYO(1).intHnum(1))
        Assert.Equal(2, Sentaku(1).intCRLTMAX)
        Assert.Equal(1, InClass2020(1).DDHH(2)(2).IntNumZero)

        '一部だけ: 授業と選択は読まない
        Fresh(3, 3)
        ' With only H and L, the counts for the skipped sections stay at 0.
        Assert.Equal(0, subGetiddFILE(strFile, "HL"))
        Assert.Equal(6, gintHour)
        Assert.Equal(1, gintLesson)
        Assert.Equal(0, gintClass)
        Assert.Equal(0, gintJyugyo)
        Assert.Equal(0, gintSJyugyo)
    End Sub

    <Fact>
    Public Sub OpeningShowsTheReportOrTheLoadedData()
        MakeTimetable()
        ' gintAIRENDO 1 with file state 1 is the case expected to open the report and the class
        ' table.
        sJSSETALL(True)
        gintAIRENDO = 1
        mdi2020.Instance.Show()
        SetREPandTena()
        Dim names = mdi2020.Instance.MdiChildren.Select(Function(f) f.Name).ToList
        Assert.Contains("frmAutoReport", names)
        Assert.Contains("frmTenall2", names)
        Assert.DoesNotContain("frmTestV", names)
        Assert.Contains("未配置　　　　1", frmAutoReport.Instance.Label1.Text)
        ' Row 0 is class 1. Column 2 is day 1, hour 3 by (d - 1) * gintHour + h - 1, which is
        ' lesson 1's second slot.
        Assert.Equal("国語", frmTenall2.Instance.Grid1.Rows(0).Cells(2).Value)
        '行の見出しはクラス名が収まる幅
        Assert.True(frmTenall2.Instance.Grid1.RowHeadersWidth > TextRenderer.MeasureText("２年１組", frmTenall2.Instance.Grid1.Font).Width)
        Assert.Equal(2, gintModeFLG)

        For Each f As Form In mdi2020.Instance.MdiChildren
            f.Close()
        Next
        ' File state 0 instead opens only the per-grade count window.
        GintFileState = 0
        SetREPandTena()
        names = mdi2020.Instance.MdiChildren.Select(Function(f) f.Name).ToList
        Assert.Equal(New List(Of String) From {"frmTestV"}, names)
        Assert.Equal(New String() {"１年", "２年"}, tNen)
        ' 2 コマ is lesson 2's one slot plus the elective's one slot.
        Assert.Contains("　２年１組　2コマ", frmTestV.Instance.List1.Items.Cast(Of String))
    End Sub

End Class
