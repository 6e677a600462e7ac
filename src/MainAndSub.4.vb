' Resets the program's shared tables and loads saved per-user settings in one pass, so it has to
' run before any screen or print routine reads these globals. Fixed lookup tables are filled
' first: weekday names, grade names, two colour palettes and full-width letters. Then the class,
' lesson, room, teacher, lesson-slot and selection tables are cut back to two blank entries with
' zero counts. Window positions and sizes, font ratios, abbreviation flags, limit options, print
' options and OBI options are read through GetSetting, each with a default for a missing key, and
' a few zero values are rebuilt from a related value and written back with SaveSetting. The OBI
' numbering depends on gintDay, gintHour and gintKihon as they stand when the call is made, and
' the routine ends by building the CurBring cursor from an icon resource.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    Public Sub subInitTBL()
        ' With On Error Resume Next, a failing statement is skipped and the next one runs. A
        ' setting that holds non-numeric text makes CInt or CShort fail and leaves that variable
        ' at whatever value it had before this call, instead of stopping the whole reset.
        On Error Resume Next
        ' Initialize is called on each working structure here, before the OBI numbering loop
        ' further down reads gintKihon.iNM.
        gintKihon.Initialize()  '基本情報
        gintMASK.Initialize()
        TenaWK1.Initialize()
        Tenawk2.Initialize() '  作業用手入れ
        TenaARI.Initialize()
        Printing.PBrush = Brushes.Black
        ' The pen is created from the brush set on the line above, so it draws with that black
        ' brush.
        Printing.PPen = New Pen(Printing.PBrush)

        '先頭の曜日は日曜日
        '曜日、学年名
        gstrYOUBI(0) = "日曜日"
        gstrYOUBI(1) = "月曜日"
        gstrYOUBI(2) = "火曜日"
        gstrYOUBI(3) = "水曜日"
        gstrYOUBI(4) = "木曜日"
        gstrYOUBI(5) = "金曜日"
        gstrYOUBI(6) = "土曜日"
        ' From index 7 the week starts again at Sunday, so entries k and k+7 match for k from 0 to
        ' 7. A start weekday plus an offset, for example Friday 5 + 3 = 8, lands on Monday without
        ' wrapping the index.
        gstrYOUBI(7) = "日曜日"
        gstrYOUBI(8) = "月曜日"
        gstrYOUBI(9) = "火曜日"
        gstrYOUBI(10) = "水曜日"
        gstrYOUBI(11) = "木曜日"
        gstrYOUBI(12) = "金曜日"
        gstrYOUBI(13) = "土曜日"
        gstrYOUBI(14) = "日曜日"

        ' Index 0 is blank. Indexes 1 to 6 are plain grades, 7 to 9 junior-high, 10 to 13
        ' high-school, 14 and 15 junior-college, 16 the catch-all and 17 to 19 further plain
        ' grades, so the codes do not follow school-year order past 16.
        gstrNEN(0) = ""
        gstrNEN(1) = "１年"
        gstrNEN(2) = "２年"
        gstrNEN(3) = "３年"
        gstrNEN(4) = "４年"
        gstrNEN(5) = "５年"
        gstrNEN(6) = "６年"
        gstrNEN(7) = "中１年"
        gstrNEN(8) = "中２年"
        gstrNEN(9) = "中３年"
        gstrNEN(10) = "高１年"
        gstrNEN(11) = "高２年"
        gstrNEN(12) = "高３年"
        gstrNEN(13) = "高４年"
        gstrNEN(14) = "短１年"
        gstrNEN(15) = "短２年"
        gstrNEN(16) = "ほか"
        gstrNEN(17) = "７年"
        gstrNEN(18) = "８年"
        gstrNEN(19) = "９年"

        ' RGB puts red in the low byte, green in the next and blue in the third, so RGB(0, 128,
        ' 255) below is 128*256 + 255*65536 = 16744448. Index 0 is 0, which is black, and it
        ' shares its index with the blank grade name; there is one colour for each gstrNEN index
        ' from 0 to 19.
        glngNENColor(0) = 0

        glngNENColor(1) = RGB(0, 128, 255)

        glngNENColor(2) = RGB(255, 0, 128)

        glngNENColor(3) = RGB(0, 128, 0)

        glngNENColor(4) = RGB(128, 0, 255)

        glngNENColor(5) = RGB(255, 0, 0)

        glngNENColor(6) = RGB(0, 144, 16)

        glngNENColor(7) = RGB(0, 0, 255)

        glngNENColor(8) = RGB(192, 0, 192)

        glngNENColor(9) = RGB(0, 192, 192)

        glngNENColor(10) = RGB(128, 128, 0)

        glngNENColor(11) = RGB(0, 64, 0)

        glngNENColor(12) = RGB(192, 0, 64)

        glngNENColor(13) = RGB(0, 96, 16)

        glngNENColor(14) = RGB(255, 128, 0)

        glngNENColor(15) = RGB(0, 128, 0)

        glngNENColor(16) = RGB(128, 0, 0)

        glngNENColor(17) = RGB(0, 0, 255)

        glngNENColor(18) = RGB(192, 0, 192)

        glngNENColor(19) = RGB(0, 192, 192)

        ' glngColorTBL is a separate palette with indexes 0 to 32. Its first entries mostly match
        ' glngNENColor but not all: index 6 is RGB(0, 64, 16) here and RGB(0, 144, 16) there.
        ' Editing one table does not change the other.
        glngColorTBL(0) = 0

        glngColorTBL(1) = RGB(0, 128, 255)

        glngColorTBL(2) = RGB(255, 0, 128)
        glngColorTBL(3) = RGB(0, 128, 0)

        glngColorTBL(4) = RGB(128, 0, 255)

        glngColorTBL(5) = RGB(255, 0, 0)

        glngColorTBL(6) = RGB(0, 64, 16)

        glngColorTBL(7) = RGB(0, 0, 255)

        glngColorTBL(8) = RGB(192, 0, 192)

        glngColorTBL(9) = RGB(0, 192, 192)

        glngColorTBL(10) = RGB(128, 128, 0)

        glngColorTBL(11) = RGB(0, 64, 0)

        glngColorTBL(12) = RGB(192, 0, 48)

        glngColorTBL(13) = RGB(0, 96, 16)

        glngColorTBL(14) = RGB(255, 128, 0)

        glngColorTBL(15) = RGB(0, 128, 0)

        glngColorTBL(16) = RGB(128, 0, 0)

        glngColorTBL(17) = RGB(0, 64, 255)

        glngColorTBL(18) = RGB(255, 0, 64)

        glngColorTBL(19) = RGB(32, 64, 0)

        glngColorTBL(20) = RGB(64, 0, 255)

        glngColorTBL(21) = RGB(64, 0, 0)
        glngColorTBL(22) = RGB(0, 128, 32)

        glngColorTBL(23) = RGB(0, 0, 64)

        glngColorTBL(24) = RGB(64, 0, 64)

        glngColorTBL(25) = RGB(0, 64, 64)

        glngColorTBL(26) = RGB(64, 64, 0)

        glngColorTBL(27) = RGB(0, 32, 0)

        glngColorTBL(28) = RGB(192, 0, 32)

        glngColorTBL(29) = RGB(0, 16, 32)

        glngColorTBL(30) = RGB(255, 64, 0)

        glngColorTBL(31) = RGB(0, 32, 0)

        glngColorTBL(32) = RGB(32, 0, 0)


        '学校
        gstrGakkoFLG = "　　　　　　"
        ' gstrGakkoFLG starts as six full-width spaces, and each enabled school type writes one
        ' character into its own fixed position from 1 to 5. With Option Strict Off the stored
        ' text is compared with 1 numerically, and a missing key returns the default 0, which
        ' leaves that position blank.
        If GetSetting("solvaNexT", "USER", "SYOU", 0) = 1 Then Mid(gstrGakkoFLG, 1, 1) = "小"
        If GetSetting("solvaNexT", "USER", "TYUU", 0) = 1 Then Mid(gstrGakkoFLG, 2, 1) = "中"
        If GetSetting("solvaNexT", "USER", "KOUK", 0) = 1 Then Mid(gstrGakkoFLG, 3, 1) = "高"
        ' The Mid statement replaces only the one character position given, so only the first
        ' character of this two-character text is written into position 4.
        If GetSetting("solvaNexT", "USER", "TANK", 0) = 1 Then Mid(gstrGakkoFLG, 4, 1) = "高専"
        If GetSetting("solvaNexT", "USER", "DAIG", 0) = 1 Then Mid(gstrGakkoFLG, 5, 1) = "大"

        ' Each master table is cut back to entries 0 and 1 with its count set to zero. Entry 0's
        ' three name fields are blanked after the Init routine runs, so they are empty whatever
        ' that routine leaves in them.
        gintClass = 0
        pC1416FLG = 0
        ReDim Class_Renamed(1)
        Call InitTbClass(Class_Renamed)
        Class_Renamed(0).strName = ""
        Class_Renamed(0).strName1 = ""
        Class_Renamed(0).strName2 = ""
        gintLesson = 0
        pL1416FLG = 0
        ReDim Lesson(1)
        Call InitTbLesson(Lesson)
        Lesson(0).strName = ""
        Lesson(0).strName1 = ""
        Lesson(0).strName2 = ""
        gintRoom = 0
        pR1416FLG = 0
        ReDim Room(1)
        ' Room goes through InitTbClass, the same routine used for Class_Renamed.
        Call InitTbClass(Room)
        Room(0).strName = ""
        Room(0).strName1 = ""
        Room(0).strName2 = ""

        ' Room(0).intLEN is 20 when gSPFlg2 is above zero and 1 otherwise, so gSPFlg2 needs its
        ' final value before this routine runs.
        If gSPFlg2 > 0 Then
            Room(0).intLEN = 20
        Else
            Room(0).intLEN = 1
        End If

        gintTeach = 0
        pT1416FLG = 0
        ReDim Teach(1)
        Call InitTbTeach(Teach)
        Teach(0).strName = ""
        Teach(0).strName1 = ""
        Teach(0).strName2 = ""

        ' Same choice for Teach(0).intLEN, driven by gSPFlg: 10 when it is above zero, otherwise
        ' 1.
        If gSPFlg > 0 Then
            Teach(0).intLEN = 10
        Else
            Teach(0).intLEN = 1
        End If
        gintJyugyo = 0
        ReDim JUGYO(1)
        Call InitTbJYUGYO(JUGYO)
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""
        gintSJyugyo = 0
        ReDim Sentaku(1)
        Call InitTbGOUDO(Sentaku)
        Sentaku(0).strName = ""
        Sentaku(0).strName1 = ""
        Sentaku(0).strName2 = ""
        ' NOKORI is only resized to two default entries; no Init routine is called for it.
        ReDim NOKORI(1)


        ReDim InClass2020(1)
        ReDim InRoom2020(1)
        ReDim InLesson2020(1)
        ReDim InTeach2020(1)

        Dim i As Integer
        ' The four 2020 arrays were just resized to indexes 0 and 1, so this bound covers every
        ' element. Initialize runs after ReDim because ReDim alone gives each structure only
        ' default field values.
        For i = 0 To 1
            InClass2020(i).Initialize()
            InRoom2020(i).Initialize()
            InLesson2020(i).Initialize()
            InTeach2020(i).Initialize()
        Next i

        ReDim ItteK(10)
        ReDim ItteO(10)
        ReDim ItteC(10)
        ReDim ItteC1(10)
        ReDim ItteR(10)
        ReDim ItteR1(10)
        ReDim ItteL(10)
        ReDim ItteL1(10)
        ReDim ItteT(10)
        ReDim ItteT1(10)
        ReDim ItteJ(10)
        ReDim ItteS(10)

        ' All twelve Itte arrays have 11 entries, 0 to 10, and each entry is initialised here.
        For i = 0 To 10
            ItteK(i).Initialize()
            ItteO(i).Initialize()
            ItteC(i).Initialize()
            ItteC1(i).Initialize()
            ItteR(i).Initialize()
            ItteR1(i).Initialize()
            ItteL(i).Initialize()
            ItteL1(i).Initialize()
            ItteT(i).Initialize()
            ItteT1(i).Initialize()
            ItteJ(i).Initialize()
            ItteS(i).Initialize()
        Next i
        ' ReDim without Preserve replaces ItteJ with a new 51-entry array, which drops the entries
        ' set in the loop above, so each of the 51 is initialised again.
        ReDim ItteJ(50)
        For i = 0 To 50
            ItteJ(i).Initialize()
        Next i


        ReDim TenatblV_Kanren(2)


        ' These ceilings are stored separately from the array sizes set above, which start at 11
        ' entries (51 for ItteJ).
        ItteKMAX = 50
        ItteOMAX = 50
        ItteCMAX = 400
        ItteRMAX = 400
        ItteLMAX = 400
        ItteTMAX = 600
        ItteSMAX = 500
        ItteJMAX = 2500
        ' Index 0 and index 26 both give full-width Z, so any n from 0 to 26 and n Mod 26 map to
        ' the same letter. Indexes 1 to 25 give A to Y; for example, 3 gives C.
        gstrNumABC(0) = "Ｚ"
        gstrNumABC(1) = "Ａ"
        gstrNumABC(2) = "Ｂ"
        gstrNumABC(3) = "Ｃ"
        gstrNumABC(4) = "Ｄ"
        gstrNumABC(5) = "Ｅ"
        gstrNumABC(6) = "Ｆ"
        gstrNumABC(7) = "Ｇ"
        gstrNumABC(8) = "Ｈ"
        gstrNumABC(9) = "Ｉ"
        gstrNumABC(10) = "Ｊ"
        gstrNumABC(11) = "Ｋ"
        gstrNumABC(12) = "Ｌ"
        gstrNumABC(13) = "Ｍ"
        gstrNumABC(14) = "Ｎ"
        gstrNumABC(15) = "Ｏ"
        gstrNumABC(16) = "Ｐ"
        gstrNumABC(17) = "Ｑ"
        gstrNumABC(18) = "Ｒ"
        gstrNumABC(19) = "Ｓ"
        gstrNumABC(20) = "Ｔ"
        gstrNumABC(21) = "Ｕ"
        gstrNumABC(22) = "Ｖ"
        gstrNumABC(23) = "Ｗ"
        gstrNumABC(24) = "Ｘ"
        gstrNumABC(25) = "Ｙ"
        gstrNumABC(26) = "Ｚ"
        gflgDO = 0
        gintCHUDAN = 0
        gintUpdateFlg = 0
        TenaFLG = 1
        ' Window positions and sizes come from the SIZE section, and a missing key yields 0
        ' through the default.
        ViewXpC = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpC", 0))
        ViewXFC = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFC", 0))
        ViewXpC2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpC2", 0))
        ViewXFC2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFC2", 0))
        ViewXpR = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpR", 0))
        ViewXFR = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFR", 0))
        ViewXpL = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpL", 0))
        ViewXFL = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFL", 0))
        ViewXpT = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpT", 0))
        ViewXFT = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFT", 0))
        ViewXpT2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpT2", 0))
        ViewXFT2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFT2", 0))
        ' ViewXFT3 defaults to the ViewXFT value read above, so ViewXFT must be loaded first. If
        ' the stored value is 0 it is replaced by ViewXFT and written back. For example, ViewXFT3
        ' stored as 0 with ViewXFT at 500 leaves 500 both in memory and in the store.
        ViewXFT3 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFT3", CStr(ViewXFT)))
        ViewXpL2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpL2", 0))
        ViewYpL2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpL2", 0))
        ViewXFL2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFL2", 0))
        ViewYFL2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFL2", 0))
        ViewXpR2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpR2", 0))
        ViewYpR2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpR2", 0))
        ViewXFR2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFR2", 0))
        ViewYFR2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFR2", 0))
        If ViewXFT3 = 0 Then
            ViewXFT3 = ViewXFT
            SaveSetting("solvaNexT", "SIZE", "ViewXFT3", CStr(ViewXFT))
        End If

        ViewXpTK = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpTK", 0))
        ViewXFTK = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFTK", 0))
        ' These two are read from the keys with a 3 suffix, and each defaults to the value the
        ' variable held before this call.
        ViewXpTV = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpTV3", CStr(ViewXpTV)))
        ViewXFTV = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFTV3", CStr(ViewXFTV)))
        ' ViewXpT3V is read from the key without a suffix and defaults to gintDay * 200, so
        ' gintDay must already be set. With gintDay at 6, a missing key gives 1200.
        ViewXpT3V = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpTV", CStr(gintDay * 200)))
        If ViewXpTV = 0 Then
            ViewXpTV = ViewXpTV
            SaveSetting("solvaNexT", "SIZE", "ViewXpTV3", CStr(ViewXpTV))
        End If
        If ViewXFTV = 0 Then
            ViewXFTV = ViewXFTV
            SaveSetting("solvaNexT", "SIZE", "ViewXFTV3", CStr(ViewXFTV))
        End If
        ' A stored 0 is also replaced by gintDay * 200 and saved back; 5 days gives 1000.
        If ViewXpT3V = 0 Then
            ViewXpT3V = gintDay * 200
            SaveSetting("solvaNexT", "SIZE", "ViewXpTV", CStr(gintDay * 200))
        End If

        ViewXFT3V = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFTV", 0))
        ViewXpV = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpV", 0))
        ViewXFV = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFV", 0))
        ViewXpVT = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpVT", 0))
        ViewXFVT = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFVT", 0))
        ViewXpS = CInt(GetSetting("solvaNexT", "SIZE", "ViewXpS", 0))
        ViewXFS = CInt(GetSetting("solvaNexT", "SIZE", "ViewXFS", 0))

        ViewYpC = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpC", 0))
        ViewYFC = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFC", 0))
        ViewYpC2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpC2", 0))
        ViewYFC2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFC2", 0))
        ViewYpR = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpR", 0))
        ViewYFR = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFR", 0))
        ViewYpL = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpL", 0))
        ViewYFL = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFL", 0))
        ViewYpT = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpT", 0))
        ViewYFT = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFT", 0))
        ViewYpT2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpT2", 0))
        ViewYFT2 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFT2", 0))
        ' The third-view Y values follow the same rule as ViewXFT3: each defaults to its base
        ' value, and a stored 0 is replaced by the base value and saved.
        ViewYpT3 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpT3", CStr(ViewYpT)))
        ViewYFT3 = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFT3", CStr(ViewYFT)))
        If ViewYpT3 = 0 Then
            ViewYpT3 = ViewYpT
            SaveSetting("solvaNexT", "SIZE", "ViewYpT3", CStr(ViewYpT))
        End If
        If ViewYFT3 = 0 Then
            ViewYFT3 = ViewYFT
            SaveSetting("solvaNexT", "SIZE", "ViewYFT3", CStr(ViewYFT))
        End If

        ViewYpTK = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpTK", 0))
        ViewYFTK = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFTK", 0))
        ViewYpTV = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpTV", 0))
        ViewYFTV = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFTV", 0))
        ' Same fallback for the T3V pair, using the ViewYpTV and ViewYFTV values read just above.
        ViewYpT3V = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpT3V", CStr(ViewYpTV)))
        ViewYFT3V = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFT3V", CStr(ViewYFTV)))
        If ViewYpT3V = 0 Then
            ViewYpT3V = ViewYpTV
            SaveSetting("solvaNexT", "SIZE", "ViewYpT3V", CStr(ViewYpTV))
        End If
        If ViewYFT3V = 0 Then
            ViewYFT3V = ViewYFTV
            SaveSetting("solvaNexT", "SIZE", "ViewYFT3V", CStr(ViewYFTV))
        End If

        ViewYpV = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpV", 0))
        ViewYFV = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFV", 0))
        ViewYpVT = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpVT", 0))
        ViewYFVT = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFVT", 0))
        ViewYpS = CInt(GetSetting("solvaNexT", "SIZE", "ViewYpS", 0))
        ViewYFS = CInt(GetSetting("solvaNexT", "SIZE", "ViewYFS", 0))
        ' Non-zero defaults apply here when keys are missing: 3980 and 2720 for the picture size,
        ' 6 for ViewNFont and 10 for each font ratio.
        ViewSXPic = CInt(GetSetting("solvaNexT", "SIZE", "ViewSXPic", 3980))
        ViewSYPic = CInt(GetSetting("solvaNexT", "SIZE", "ViewSYPic", 2720))
        ViewNFont = CShort(GetSetting("solvaNexT", "SIZE", "ViewNFont", 6))
        SViewFLG = CShort(GetSetting("solvaNexT", "OPTION", "SVIEWFLG", 0))
        gintFontRatio = CShort(GetSetting("solvaNexT", "SIZE", "FontRatio", 10))
        gintFontRatiov2 = CShort(GetSetting("solvaNexT", "SIZE", "FontRatiov2", 10))
        gintFontRatiov3 = CShort(GetSetting("solvaNexT", "SIZE", "FontRatiov3", 10))

        ' The Moj flags always restart at 0, while the Ryak flags are restored from the store.
        MojFLGC = 0
        MojFLGR = 0
        MojFLGL = 0
        MojFLGT = 0
        RyakFLGC = CShort(GetSetting("solvaNexT", "SIZE", "RyakFLGC", 0))
        RyakFLGR = CShort(GetSetting("solvaNexT", "SIZE", "RyakFLGR", 0))
        RyakFLGL = CShort(GetSetting("solvaNexT", "SIZE", "RyakFLGL", 0))
        RyakFLGT = CShort(GetSetting("solvaNexT", "SIZE", "RyakFLGT", 0))

        ' Each of the four limit checks defaults to 1 when its key is missing.
        F_CRLT_LimitDHCRLT.intC = CInt(GetSetting("solvaNexT", "RemoveFromDH", "checkC", "1"))
        F_CRLT_LimitDHCRLT.intR = CInt(GetSetting("solvaNexT", "RemoveFromDH", "checkR", "1"))
        F_CRLT_LimitDHCRLT.intL = CInt(GetSetting("solvaNexT", "RemoveFromDH", "checkL", "1"))
        F_CRLT_LimitDHCRLT.intT = CInt(GetSetting("solvaNexT", "RemoveFromDH", "checkT", "1"))

        ' Only the exact text "0", which is also the default, turns F_Bol_LimitAll off; any other
        ' stored text turns it on.
        If GetSetting("solvaNexT", "RemoveFromDH", "checkRemAll", "0") = "0" Then
            F_Bol_LimitAll = False

        Else
            F_Bol_LimitAll = True

        End If
        ' Only the exact text "2" selects type 2; a missing key or any other value gives 1.
        If GetSetting("solvaNexT", "RemoveFromDH", "kindofDH", "1") = "2" Then
            F_Int_LimitDHType = 2

        Else
            F_Int_LimitDHType = 1
        End If

        F_Int_LimitAlwaysViewUI = CInt(GetSetting("solvaNexT", "RemoveFromDH", "AlwaysViewUI", 1))

        GstrNameOfHelpP = GetSetting("solvaNexT", "USER", "NameOfHelp", "")

        ' Popup indexes and cut flags are cleared so nothing from before this call carries over.
        ' gintNOKORISJ starts at -1 rather than 0.
        popCINDEX = 0
        popRINDEX = 0
        popLINDEX = 0
        popTINDEX = 0
        popJINDEX = 0
        popSINDEX = 0
        popSAINDEX = 0
        popSENNO = 0
        cutCFLG = 0
        cutRFLG = 0
        cutLFLG = 0
        cutTFLG = 0
        cutJFLG = 0
        cutSFLG = 0
        cutSAFLG = 0
        gintNOKORISJ = -1
        ' In order, the three messages are: a printer error asking the user to clear it and retry,
        ' a notice that file output has finished, and a file-processing error that stops output.
        printErr = "印刷の際にプリンタでエラーが発生しました。エラーを解除してから再試行してください"
        printEnd = "ファイルへの出力が終了しました"
        printErr2 = "ファイルの処理でエラーが発生しました。出力を中止します"

        ' Slot 0 of gintGakujiOpt is not an option itself. Its iNum counts the enabled options 1
        ' to 18, and its FLG later holds the continuous-printing setting.
        gintGakujiOpt(0).iNum = 0

        For i = 1 To 18
            ' The section name ends with gstrCSVReg, so that variable must be set beforehand, and
            ' the key is the option number as text. A positive value turns the option on and
            ' becomes its order; anything else turns it off with order 0.
            gintGakujiOpt(i).iJUN = GetSetting("solvaNexT", "GAKUJI" + gstrCSVReg, Trim(i), "0")
            If gintGakujiOpt(i).iJUN > 0 Then
                gintGakujiOpt(i).FLG = 1
                gintGakujiOpt(0).iNum = gintGakujiOpt(0).iNum + 1
            Else
                gintGakujiOpt(i).FLG = 0
                gintGakujiOpt(i).iJUN = 0
            End If
        Next i

        ' When no option is enabled, seven defaults are turned on: options 1 and 3 to 8, with
        ' orders 1 to 7. Options 2 and 9 to 18 stay off, and option 3, for example, gets order 2.
        If gintGakujiOpt(0).iNum = 0 Then
            gintGakujiOpt(0).iNum = 7

            gintGakujiOpt(1).iJUN = 1
            gintGakujiOpt(1).FLG = 1

            gintGakujiOpt(3).iJUN = 2
            gintGakujiOpt(3).FLG = 1

            gintGakujiOpt(4).iJUN = 3
            gintGakujiOpt(4).FLG = 1

            gintGakujiOpt(5).iJUN = 4
            gintGakujiOpt(5).FLG = 1

            gintGakujiOpt(6).iJUN = 5
            gintGakujiOpt(6).FLG = 1

            gintGakujiOpt(7).iJUN = 6
            gintGakujiOpt(7).FLG = 1

            gintGakujiOpt(8).iJUN = 7
            gintGakujiOpt(8).FLG = 1

        End If
        '連続印刷
        gintGakujiOpt(0).FLG = CShort(GetSetting("solvaNexT", "GAKUJI" + gstrCSVReg, "RENZOKU", "0"))

        ' Print options come from a section whose name ends with gstrPrtReg, so that must be set
        ' before this call.
        gintFRAME = CShort(GetSetting("solvaNexT", "Print" + gstrPrtReg, "FRAME", 0))
        gintSenflg = CShort(GetSetting("solvaNexT", "Print" + gstrPrtReg, "Senflg", 0))
        gintSenClsflg = CShort(GetSetting("solvaNexT", "Print" + gstrPrtReg, "SenClsflg", 0))
        gintObiStart = CShort(GetSetting("solvaNexT", "OBI", "Start", 1))
        gintObiDay = CShort(GetSetting("solvaNexT", "OBI", "Day", 5))
        gintObiHour = CShort(GetSetting("solvaNexT", "OBI", "Hour", 6))
        ' Every day-and-hour cell whose gintKihon.iNM is above 0 gets the next number, day by day
        ' and then hour by hour within a day. With 2 days of 3 hours and non-zero cells (1,1),
        ' (1,3) and (2,2), those cells get 1, 2 and 3, and gintObiMax ends at 3. Cells with 0 keep
        ' whatever gintobiNum already held.
        gintObiMax = 0
        Dim j As Integer
        For i = 1 To gintDay
            For j = 1 To gintHour
                If gintKihon.iNM(i, j) > 0 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(i, j) = gintObiMax
                End If
            Next j
        Next i

        ' Six FD/FH/FJ triples and six GD/GJ pairs are loaded by number; each defaults to 0 or
        ' empty text when missing.
        gintObiFD(1) = CShort(GetSetting("solvaNexT", "OBI", "FD1", 0))
        gintObiFH(1) = CShort(GetSetting("solvaNexT", "OBI", "FH1", 0))
        gstrObiFL(1) = GetSetting("solvaNexT", "OBI", "FJ1", "")

        gintObiFD(2) = CShort(GetSetting("solvaNexT", "OBI", "FD2", 0))
        gintObiFH(2) = CShort(GetSetting("solvaNexT", "OBI", "FH2", 0))
        gstrObiFL(2) = GetSetting("solvaNexT", "OBI", "FJ2", "")

        gintObiFD(3) = CShort(GetSetting("solvaNexT", "OBI", "FD3", 0))
        gintObiFH(3) = CShort(GetSetting("solvaNexT", "OBI", "FH3", 0))
        gstrObiFL(3) = GetSetting("solvaNexT", "OBI", "FJ3", "")

        gintObiFD(4) = CShort(GetSetting("solvaNexT", "OBI", "FD4", 0))
        gintObiFH(4) = CShort(GetSetting("solvaNexT", "OBI", "FH4", 0))
        gstrObiFL(4) = GetSetting("solvaNexT", "OBI", "FJ4", "")

        gintObiFD(5) = CShort(GetSetting("solvaNexT", "OBI", "FD5", 0))
        gintObiFH(5) = CShort(GetSetting("solvaNexT", "OBI", "FH5", 0))
        gstrObiFL(5) = GetSetting("solvaNexT", "OBI", "FJ5", "")

        gintObiFD(6) = CShort(GetSetting("solvaNexT", "OBI", "FD6", 0))
        gintObiFH(6) = CShort(GetSetting("solvaNexT", "OBI", "FH6", 0))
        gstrObiFL(6) = GetSetting("solvaNexT", "OBI", "FJ6", "")

        gintObiGD(1) = CShort(GetSetting("solvaNexT", "OBI", "GD1", 0))
        gstrObiGL(1) = GetSetting("solvaNexT", "OBI", "GJ1", "")

        gintObiGD(2) = CShort(GetSetting("solvaNexT", "OBI", "GD2", 0))
        gstrObiGL(2) = GetSetting("solvaNexT", "OBI", "GJ2", "")

        gintObiGD(3) = CShort(GetSetting("solvaNexT", "OBI", "GD3", 0))
        gstrObiGL(3) = GetSetting("solvaNexT", "OBI", "GJ3", "")

        gintObiGD(4) = CShort(GetSetting("solvaNexT", "OBI", "GD4", 0))
        gstrObiGL(4) = GetSetting("solvaNexT", "OBI", "GJ4", "")

        gintObiGD(5) = CShort(GetSetting("solvaNexT", "OBI", "GD5", 0))
        gstrObiGL(5) = GetSetting("solvaNexT", "OBI", "GJ5", "")

        gintObiGD(6) = CShort(GetSetting("solvaNexT", "OBI", "GD6", 0))
        gstrObiGL(6) = GetSetting("solvaNexT", "OBI", "GJ6", "")

        '新しいマウスカーソル
        'マウスカーソルをアイコンにする
        CURico = My.Resources._2004point3
        '透過色のあるIconはBitmapに変換する必要あり
        Dim bmpBring As New Bitmap(Cursors.Default.Size.Width, Cursors.Default.Size.Height)
        'Bitmapに描画
        Dim g As Graphics = Graphics.FromImage(bmpBring)
        ' The icon is drawn stretched to the default cursor's width and height, so CurBring
        ' matches the system cursor size whatever the icon's own size.
        g.DrawImage(CURico.ToBitmap, 0, 0, Cursors.Default.Size.Width, Cursors.Default.Size.Height)
        ' Disposing the Graphics before GetHicon ends drawing on the bitmap before its icon handle
        ' is taken.
        g.Dispose()
        'Bitmapをカーソルに設定する
        CurBring = New Cursor(bmpBring.GetHicon())
        ' The bitmap can go once GetHicon has returned, because the cursor was built from the icon
        ' handle, not from the bitmap object.
        bmpBring.Dispose()

    End Sub
End Module
