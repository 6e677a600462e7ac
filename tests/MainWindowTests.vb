''' <summary>
''' Drives the main window's menus through the shared window instance and the global mode, user and
''' undo values, then checks which items are enabled or checked, the file-dialog filters and the
''' recent-files list. Each test calls FreshMenu first, so settings and recent entries left by an
''' earlier test do not leak in. Recent() reads the list straight off the File menu, and GetSetting
''' reads back what was stored in the registry. Dialog answers are queued with AnswerNext before any
''' call that would show a message box or file dialog.
''' </summary>
Public Class MainWindowTests

    Private ReadOnly M As mdi2020 = mdi2020.Instance

    '設定を空にしてから、前のテストが残した最近使ったファイルの項目を外す
    Private Sub FreshMenu()
        Fresh()
        RegSort(0)
    End Sub

    Private Function Recent() As String()
        ' Returns the texts of the items from index 11 up to, but not including, the last item.
        ' With no recent entries the menu holds 12 items, so Count - 12 is zero and the result is
        ' empty; with three entries it returns items 11 to 13.
        Return M.menuFile.DropDownItems.Cast(Of ToolStripItem).Skip(11).Take(M.menuFile.DropDownItems.Count - 12).Select(Function(x) x.Text).ToArray
    End Function

    <Fact>
    Public Sub MenusFollowTheMode()
        FreshMenu()
        gintModeFLG = 0 : subMenuSET()
        Assert.True(M.menuOpen.Enabled) : Assert.False(M.menuSave.Enabled) : Assert.False(M.window.Enabled)
        gintModeFLG = 1 : subMenuSET()
        Assert.False(M.menuFile.Enabled) : Assert.True(M.window.Enabled) : Assert.False(M.menuMake.Enabled)
        'ファイルを開いた状態: 一手戻しは記録の設定と手数による。指定時間割は 5 以上だけが入れる
        gintUsers = 4 : gintItteFLG = 2 : ItteCount = 1 : gintItteView = 2
        ' Expects menuItteLittle checked for gintItteFLG = 2 and menuItteViewAll checked for
        ' gintItteView = 2; the next block flips each value to check the opposite marks.
        gintModeFLG = 2 : subMenuSET()
        Assert.True(M.menuSave.Enabled) : Assert.True(M.menuMake.Enabled) : Assert.True(M.menuItteModosi.Enabled)
        Assert.True(M.menuItteLittle.Checked) : Assert.False(M.menuItteNot.Checked)
        Assert.True(M.menuItteViewAll.Checked) : Assert.False(M.menuItteView.Checked)
        Assert.False(M.menuShiteiITIRAN.Enabled)
        ' With gintItteFLG = 1 neither undo-mode item is checked, and zero recorded steps disable
        ' undo itself.
        gintUsers = 5 : gintItteFLG = 1 : ItteCount = 0 : gintItteView = 1 : subMenuSET()
        Assert.True(M.menuShiteiNo4.Enabled) : Assert.False(M.menuItteModosi.Enabled)
        Assert.False(M.menuItteLittle.Checked) : Assert.False(M.menuItteNot.Checked) : Assert.True(M.menuItteView.Checked)
        ' gintItteFLG = 0 checks menuItteNot and disables menuIttecls, even though three steps are
        ' recorded.
        gintItteFLG = 0 : ItteCount = 3 : subMenuSET()
        Assert.False(M.menuIttecls.Enabled) : Assert.True(M.menuItteNot.Checked)
        ' Mode 3 keeps Save enabled while File, Tools, the window list and the timetable items are
        ' disabled.
        gintModeFLG = 3 : subMenuSET()
        Assert.False(M.menuFile.Enabled) : Assert.True(M.menuSave.Enabled) : Assert.False(M.menuTools.Enabled)
        Assert.False(M.menuShiteiNo1.Enabled) : Assert.False(M.window.Enabled)
    End Sub

    <Fact>
    Public Sub KakikaeMenusAndSpecialOptionsOnlyForEditionFive()
        FreshMenu()
        ' Flag 5 with exactly five users shows pop1Kakikae and pop2Kakikae and sets gSPFlg to 5.
        ' Raising the user count to 6 with the same flag hides both and resets gSPFlg to 0.
        SaveSetting("solvaNexT", "OPTION", "GSPFLG", "5")
        SaveSetting("solvaNexT", "USER", "Users", "5")
        fiRegCheck()
        Assert.True(M.pop1Kakikae.Available) : Assert.True(M.pop2Kakikae.Available) : Assert.Equal(5, gSPFlg)
        SaveSetting("solvaNexT", "USER", "Users", "6")
        fiRegCheck()
        Assert.False(M.pop1Kakikae.Available) : Assert.False(M.pop2Kakikae.Available) : Assert.Equal(0, gSPFlg)
    End Sub

    <Fact>
    Public Sub DialogsOfferTheirDataKinds()
        FreshMenu()
        ' GBolTextFile is turned on only for this test and turned back off at its end.
        Printing.GBolTextFile = True
        Dim name As String = Path.Combine(Path.GetTempPath(), "t.ide")
        AnswerNext(DialogResult.Cancel)
        '保存は .idex へ誘導する。取り消せば "" を返すが、名前は .idex に変わったまま
        Assert.Equal("", fstrGetPathName(-2, name))
        Assert.Equal(Path.Combine(Path.GetTempPath(), "t.idex"), name)
        Assert.Equal("時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide", M.CmnDialogSave.Filter)
        ' TrimStart lets the check pass whether DefaultExt is stored with or without the dot.
        Assert.Equal("idex", M.CmnDialogSave.DefaultExt.TrimStart("."c))
        '-20 は渡された種類だけを出す
        name = "t.ide"
        Assert.Equal("", fstrGetPathName(-20, name))
        Assert.Equal("t.ide", name)
        Assert.Equal("時間割データ (*.ide)|*.ide", M.CmnDialogSave.Filter)
        '読み込み: 30 は .idex だけ、3 は以前の .idd まで
        fstrGetPathName(30, name)
        Assert.Equal("時間割データ (*.idex)|*.idex", M.CmnDialogOpen.Filter)
        fstrGetPathName(3, name)
        Assert.EndsWith("|以前の時間割データ (*.idd)|*.idd", M.CmnDialogOpen.Filter)
        '結合・連結・分割保存も、取り消せば "" を返す
        Assert.Equal({"", "", ""}, {fstrGetPathName(13, name), fstrGetPathName(14, name), fstrGetPathName(-12, name)})
        Printing.GBolTextFile = False
    End Sub

    <Fact>
    Public Sub TextOutputGoesToOneKeptTempFile()
        FreshMenu()
        Printing.GBolTextFile = False
        Dim s As String = "x.txt"
        ' With text output off, code 8 is expected to create a temporary file, store its path
        ' under OPTION/TEMPPATH and return that same path on a second call.
        Dim p1 As String = fstrGetPathName(8, s)
        Assert.True(File.Exists(p1))
        Assert.Equal(p1, GetSetting("solvaNexT", "OPTION", "TEMPPATH"))
        Assert.Equal(p1, fstrGetPathName(8, s))
        '記録したファイルが消えていれば新しく作る
        File.Delete(p1)
        Dim p2 As String = fstrGetPathName(8, s)
        Assert.True(File.Exists(p2))
        Assert.Equal(p2, GetSetting("solvaNexT", "OPTION", "TEMPPATH"))
        ' Deleted so that no file from this test stays in the temp folder.
        File.Delete(p2)
    End Sub

    <Fact>
    Public Sub RecentFilesAreAddedReorderedCutAndRebuilt()
        FreshMenu()
        Assert.Empty(Recent())
        Assert.Same(M.menuEnd, M.menuFile.DropDownItems(11))
        ' Adding A, B, C and then A again leaves three entries, newest first, because the repeated
        ' A moves to the top instead of being listed twice. LastFile follows the last name added.
        For Each f In {"A", "B", "C", "A"}
            subPutRecentFiles(f)
        Next
        Assert.Equal("A", GetSetting("solvaNexT", "USER", "LastFile"))
        ' RegSort(0) rebuilds the menu from the stored list. After that the third entry carries
        ' MergeIndex 3, menuEnd sits right after the list and MRecent is hidden.
        RegSort(0)
        Assert.Equal({"A", "C", "B"}, Recent())
        Assert.Equal(3, M.menuFile.DropDownItems(13).MergeIndex)
        Assert.Same(M.menuEnd, M.menuFile.DropDownItems(14))
        Assert.False(M.MRecent.Available)
        '確認して外す (いいえなら残す)。最後に開いたファイルなら、その記録も消す
        AnswerNext(DialogResult.No)
        subCutRecentFiles("C")
        ' The No answer leaves C stored as entry 2.
        Assert.Equal("C", GetSetting("solvaNexT", "Recent", "2"))
        AnswerNext(DialogResult.Yes)
        subCutRecentFiles("A")
        RegSort(0)
        Assert.Equal({"C", "B"}, Recent())
        Assert.Equal("", GetSetting("solvaNexT", "USER", "LastFile"))
        'Delete キーで選んだ項目を外す
        M.menuFile.DropDownItems(12).Select()
        M.MRecent_Keydown(M.menuFile.DropDown, New KeyEventArgs(Keys.Delete))
        Assert.Equal({"C"}, Recent())
    End Sub

    <Fact>
    Public Sub StartupReadsTheListOfAtMostTwenty()
        FreshMenu()
        ' Num claims 21 entries although only entry 1 is written. subGetReg is expected to cap the
        ' count at 20, still build 20 menu items and write the capped count back.
        SaveSetting("solvaNexT", "Recent", "Num", "21")
        SaveSetting("solvaNexT", "Recent", "1", "X")
        SaveSetting("solvaNexT", "USER", "LastFile", "X")
        subGetReg(0)
        Assert.Equal("X", gstrLastFile)
        Assert.Equal(20, Recent().Length)
        Assert.Equal("X", Recent()(0))
        Assert.Equal("20", GetSetting("solvaNexT", "Recent", "Num"))
        RegSort(0)
    End Sub

    <Fact>
    Public Sub ClickOnAVanishedRecentFileDropsIt()
        FreshMenu()
        ' The GUID in the name keeps the file from existing, so clicking its entry takes the
        ' missing-file path.
        Dim gone As String = Path.Combine(Path.GetTempPath(), "gone_" & Guid.NewGuid.ToString & ".ide")
        subPutRecentFiles("B.ide")
        subPutRecentFiles(gone)
        subPutRecentFiles("C.ide")
        RegSort(0)
        ' Index 12 is the middle entry, the vanished file. Clicking it removes that entry only,
        ' renumbers the rest to MergeIndex 1 and 2 and stores Num 2.
        M.menuFile.DropDownItems(12).PerformClick()
        Assert.Equal({"C.ide", "B.ide"}, Recent())
        Assert.Equal({1, 2}, M.menuFile.DropDownItems.Cast(Of ToolStripItem).Skip(11).Take(2).Select(Function(x) x.MergeIndex).ToArray)
        Assert.Equal("2", GetSetting("solvaNexT", "Recent", "Num"))
        RegSort(0)
    End Sub

    <Fact>
    Public Sub OpeningARecentFileReordersTheMenuToo()
        FreshMenu()
        Dim opened As String = Path.Combine(Path.GetTempPath(), "recent_test.idd")
        Dim gone As String = Path.Combine(Path.GetTempPath(), "gone_" & Guid.NewGuid.ToString & ".idd")
        ' A small real file is written, so clicking its entry opens it instead of dropping it.
        File.WriteAllLines(opened, {"[H]", "5,6"})
        subPutRecentFiles(opened)
        subPutRecentFiles(gone)
        RegSort(0)
        ' Index 12 holds the opened file, listed second because gone was added last. Opening it
        ' moves it to the top.
        M.menuFile.DropDownItems(12).PerformClick()
        Assert.Equal({opened, gone}, Recent())
        '並べ替えのあとで無いファイルを押すと、それだけが外れる
        M.menuFile.DropDownItems(12).PerformClick()
        Assert.Equal({opened}, Recent())
        Assert.Equal(opened, GetSetting("solvaNexT", "Recent", "1"))
        ' Fresh and RegSort run again so the opened file and its entry do not carry into later
        ' tests.
        Fresh()
        RegSort(0)
    End Sub

End Class
