''' <summary>
''' Builds a small timetable in the global tables and checks how the MDI windows react to it. Build
''' fills the class, room, Lesson and Teach entries, three lessons and one elective, then calls
''' sJSSETALL(True). Each test then shows windows under mdi2020 and changes placement fields on
''' JUGYO or Sentaku. It calls a paint, enable or unload routine and compares list text, row headers
''' or window state. Every test starts through Build and so through Fresh, and no table or window
''' carries over.
''' </summary>
Public Class ViewTests

    'クラス 1A-3A、先生 2 人、授業: 1A に 2 コマ、3A に 1 コマ、2A に 1 コマ。選択授業 1 件 (1A と 2A、先生 2)
    Private Sub Build()
        Fresh()
        mdi2020.Instance.Show() '子の窓は親が出ているときだけ見える
        ' Each table is sized to its count and filled from index 1, so entry i is the i-th item.
        ' JUGYO and Sentaku get one spare slot above their counts.
        gintClass = 3 : ReDim Class_Renamed(3) : InitTbClass(Class_Renamed)
        gintRoom = 3 : ReDim Room(3) : InitTbClass(Room)
        gintLesson = 2 : ReDim Lesson(2) : InitTbLesson(Lesson)
        gintTeach = 2 : ReDim Teach(2) : InitTbTeach(Teach)
        For i = 1 To 3
            Class_Renamed(i).strName = i & "A" : Class_Renamed(i).intNum = i : Room(i).intNum = i
        Next
        For i = 1 To 2
            Lesson(i).strName = "科目" & i : Teach(i).strName = "先生" & i : Teach(i).intNum = i
        Next
        gintJyugyo = 3 : ReDim JUGYO(4) : InitTbJYUGYO(JUGYO)
        ' Class 1A thus holds 2 lesson periods plus the elective's 1, which is the unplaced count
        ' of 3 expected later. Class 3A holds 1.
        SetJ(1, 1, 1, 2) : SetJ(2, 3, 2, 1) : SetJ(3, 2, 1, 1)
        gintSJyugyo = 1 : ReDim Sentaku(2) : InitTbGOUDO(Sentaku)
        With Sentaku(1)
            .strName = "選択" : .numMAX = 1 : .intCRLTMAX = 2
            .intNKJH(1).intKnum = 1 : .intNKJH(1).intJnum = 1 : .intNKJH(1).intHOPT = 30
            For r = 1 To 2
                .CRLT(r).intC = r : .CRLT(r).intR = r : .CRLT(r).intL = 2 : .CRLT(r).intT = 2
                .CRLT(r).jFlg = "○".ToCharArray
            Next
        End With
        sJSSETALL(True)
    End Sub

    '授業 n: クラス c (教室も c)、科目 1、先生 t、m コマ (未配置)
    Private Sub SetJ(n As Integer, c As Integer, t As Integer, m As Integer)
        JUGYO(n).CRLT(0).intC = c : JUGYO(n).CRLT(0).intR = c : JUGYO(n).CRLT(0).intL = 1 : JUGYO(n).CRLT(0).intT = t
        JUGYO(n).numMAX = m
        For z = 1 To m
            JUGYO(n).intNKJH(z).intKnum = z : JUGYO(n).intNKJH(z).intJnum = z : JUGYO(n).intNKJH(z).intHOPT = 10
        Next
    End Sub

    <Fact>
    Public Sub OpenViewsAreRepaintedAfterDataChanges()
        Build()
        frmClassJA.Instance.Show() : frmTeachJA.Instance.Show()
        sfrmPaintALL()
        Assert.Equal("1A　配置 0　未配置 3", frmClassJA.Instance.List1.Items(0))
        Assert.Equal("先生1　計 0　授業 0　担任 0", frmTeachJA.Instance.List1.Items(0))
        ' This gives lesson 1's first period a day and an hour, so teacher 1 counts one lesson
        ' once that view is repainted.
        JUGYO(1).intDnum(1) = 1 : JUGYO(1).intHnum(1) = 2
        'sfrmPaintALLnMe はコマ表を作り直し、自分以外を描き直す
        sfrmPaintALLnMe(frmClassJA.Instance)
        Assert.Equal("先生1　計 1　授業 1　担任 0", frmTeachJA.Instance.List1.Items(0))
        Assert.Equal("1A　配置 0　未配置 3", frmClassJA.Instance.List1.Items(0))
        sfrmPaintByType(GetType(frmClassJA))
        ' frmClassJA was left out by sfrmPaintALLnMe above. Painting by type reaches it, and it
        ' now shows 1 placed and 2 unplaced of 1A's 3.
        Assert.Equal("1A　配置 1　未配置 2", frmClassJA.Instance.List1.Items(0))
        '隠れた窓は描き直さない
        Sentaku(1).intDnum(1) = 2 : Sentaku(1).intHnum(1) = 1 : sJSSETALL(True)
        frmTeachJA.Instance.Hide()
        sfrmPaintALL()
        ' The elective's placement raises 1A to 2 placed. Teacher 2's line keeps its old zeros
        ' because frmTeachJA was hidden before sfrmPaintALL.
        Assert.Equal("1A　配置 2　未配置 1", frmClassJA.Instance.List1.Items(0))
        Assert.Equal("先生2　計 0　授業 0　担任 0", frmTeachJA.Instance.List1.Items(1))
    End Sub

    <Fact>
    Public Sub WindowsAreDisabledAndClosedAllButOne()
        Build()
        frmClassJA.Instance.Show() : frmTeachJA.Instance.Show() : fmLOG.Instance.Show()
        sfrmEnableALLnMe(frmTeachJA.Instance, False)
        Assert.False(frmClassJA.Instance.Enabled) : Assert.False(fmLOG.Instance.Enabled) : Assert.True(frmTeachJA.Instance.Enabled)
        subEnabledAll(True)
        Assert.True(frmClassJA.Instance.Enabled)
        subUNLoadWithoutME("frmTeachJA")
        Assert.Equal({"frmTeachJA"}, mdi2020.Instance.MdiChildren.Select(Function(f) f.Name).ToArray)
        subUNLoadWithoutME(Nothing)
        Assert.Empty(mdi2020.Instance.MdiChildren)
        'すべて閉じる
        frmClassA.Instance.Show() : frmClassJA.Instance.Show() : frmTeachJA.Instance.Show() : frmTenall2.Instance.Show()
        Assert.Equal(0, subUNLoadAll())
        Assert.Empty(mdi2020.Instance.MdiChildren)
    End Sub

    <Fact>
    Public Sub TenaoshiWindowIsFoundByIndexAndTable()
        Build()
        Dim a As New TENAOSI.TenaTBL With {.intNum = 1, .intKnum = 1, .intHOPT = 10}
        Dim b As New TENAOSI.TenaTBL With {.intNum = 2, .intKnum = 1, .intHOPT = 10}
        Dim f As New frmTenav3() With {.Tenav3tblVI = {a, b}, .IndexOfShitei = 2}
        f.Show()
        Assert.Same(mdi2020.Instance, f.MdiParent)
        ' A lookup finds a window by index and the same entries in any order, returning 1 for f.
        ' Another index, fewer entries, index 0 or an empty table each give 0.
        Assert.Equal(1, Find_frmTenav3(2, {b, a}))
        Assert.Equal(0, Find_frmTenav3(3, {a, b}))
        Assert.Equal(0, Find_frmTenav3(2, {a}))
        Assert.Equal(0, Find_frmTenav3(0, {a, b}))
        Assert.Equal(0, Find_frmTenav3(2, New TENAOSI.TenaTBL() {}))
        Dim g As New frmTenav3() With {.Tenav3tblVI = {a}}
        g.Show()
        ' g, given no IndexOfShitei, is found with index 0 and its one-entry table, and the result
        ' is 2, not f's 1.
        Assert.Equal(2, Find_frmTenav3(0, {a}))
    End Sub

    <Fact>
    Public Sub TenaoshiWindowShowsTheClassesOfItsTable()
        Build()
        ' Entry 2 is lesson 2 in 3A and entry 1 is lesson 1 in 1A. The rows come out as 1A then
        ' 3A, not in table order.
        Dim f As New frmTenav3() With {.Tenav3tblVI = {New TENAOSI.TenaTBL With {.intNum = 2, .intHOPT = 10}, New TENAOSI.TenaTBL With {.intNum = 1, .intHOPT = 10}}}
        ' With intHOPT 30, the value given to the elective in Build, the rows are the elective's
        ' classes 1A and 2A.
        Dim g As New frmTenav3() With {.Tenav3tblVI = {New TENAOSI.TenaTBL With {.intNum = 1, .intHOPT = 30}}}
        f.Show() : g.Show()
        sfrmPaintALL()
        Dim rows = Function(v As frmTenav3) v.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.HeaderCell.Value)).ToArray
        Assert.Equal({"1A", "3A"}, rows(f))
        Assert.Equal({"1A", "2A"}, rows(g))
    End Sub

    <Fact>
    Public Sub DeletingAClassShiftsTheRestDown()
        Build()
        gintItteFLG = 1 : ItteCount = 0 : TesuCNT = 0
        frmClassA.Instance.Show() : frmClassJA.Instance.Show()
        sfrmPaintALL()
        '切り取り = 写してから消す
        popCINDEX = 2
        ' Copying class 2 with False puts it in popClass, sets cutCFLG to 1 and enables paste,
        ' which together mark a cut.
        CopyClass(False)
        Assert.Equal("2A", popClass.strName) : Assert.Equal(1, cutCFLG) : Assert.True(mdi2020.Instance.popCPASTE.Enabled)
        ' Deleting slot 2 moves 3A down to slot 2 and renumbers it. Lessons in class 3 now point
        ' at 2, while lesson 3, which was in the deleted class, gets class 0.
        DELClass()
        Assert.Equal(2, gintClass)
        Assert.Equal({"1A", "3A"}, {Class_Renamed(1).strName, Class_Renamed(2).strName})
        Assert.Equal(2, Class_Renamed(2).intNum)
        Assert.Equal({1, 2, 0}, {JUGYO(1).CRLT(0).intC, JUGYO(2).CRLT(0).intC, JUGYO(3).CRLT(0).intC})
        Assert.False(frmClassA.Instance.Picture1.Item(3).Visible)
        Assert.Equal(1, ItteCount) : Assert.Equal(1, TesuCNT) : Assert.Equal(0, cutCFLG)
        Assert.Equal("新規挿入", mdi2020.Instance.popCINS.Text)
        Assert.Equal({"1A　配置 0　未配置 3", "3A　配置 0　未配置 1"}, frmClassJA.Instance.List1.Items.Cast(Of String).ToArray)
        '最後のクラスを消すと、今のクラスも一つ前へ戻る
        gcurPoint = 2 : popCINDEX = 2
        DELClass()
        Assert.Equal(1, gintClass) : Assert.Equal(1, gcurPoint)
        Assert.False(frmClassA.Instance.Picture1.Item(2).Visible)
        Assert.Equal(2, ItteCount) : Assert.Equal(0, JUGYO(2).CRLT(0).intC)
    End Sub

    <Fact>
    Public Sub ElectiveSelectionListsEveryElective()
        Build()
        gintSJyugyo = 2 : ReDim Preserve Sentaku(3) : Sentaku(2).Initialize() : Sentaku(2).strName = "選択２"
        mdi2020.Instance.Bounds = New System.Drawing.Rectangle(200, 150, 800, 600)
        ' Shown with mdi2020 as its owner, the form is a separate top-level window, as the check
        ' that MdiParent is Nothing confirms.
        frmSenCheck.Instance.Show(mdi2020.Instance)
        '主窓の外 (0,0) からは主窓の中央に出る
        Dim main As System.Drawing.Rectangle = mdi2020.Instance.DesktopBounds, own As System.Drawing.Rectangle = frmSenCheck.Instance.DesktopBounds
        Assert.Null(frmSenCheck.Instance.MdiParent)
        Assert.InRange(own.X + own.Width \ 2 - (main.X + main.Width \ 2), -2, 2)
        Assert.InRange(own.Y + own.Height \ 2 - (main.Y + main.Height \ 2), -2, 2)
        Dim frame As GroupBox = frmSenCheck.Instance.Controls.OfType(Of GroupBox).Single
        Dim boxes = frame.Controls.OfType(Of CheckBox).ToArray
        Assert.Equal({"選択", "選択２"}, boxes.Select(Function(c) c.Text).ToArray)
        Assert.Equal({1, 2}, boxes.Select(Function(c) CInt(c.Tag)).ToArray)
        frmSenCheck.Instance.Close()
    End Sub

End Class
