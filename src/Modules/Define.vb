'データ表と共通の変数
Module Define

    '曜日×時限の表
    Public Structure NameTable
        ''' <summary>
        ''' Indexed as (day, hour). Initialize sizes it to at least 0..14 by 0..16.
        ''' </summary>
        Dim iNM(,) As Integer

        ''' <summary>
        ''' With False the grid stays Nothing until Initialize is called.
        ''' </summary>
        Public Sub New(ByVal blnInit As Boolean)
            If blnInit Then Initialize()
        End Sub

        '今の曜日・時限の上限に合わせて用意する (入っている値は残す)
        Public Sub Initialize()
            ' ReDim creates a new array, so other copies that still point to the old array are not
            ' affected. Values are copied only over the overlapping part: growing from 0..14 to
            ' 0..20 days keeps rows 0..14 and leaves 15..20 at 0, and shrinking drops whatever no
            ' longer fits.
            Dim old(,) As Integer = iNM, d As Integer, h As Integer
            ReDim iNM(Math.Max(gintDayMAX, gintDay), Math.Max(gintHourMAX, gintHour))
            ' On a first call there is nothing to copy.
            If old Is Nothing Then Exit Sub
            For d = 0 To Math.Min(UBound(old, 1), UBound(iNM, 1))
                For h = 0 To Math.Min(UBound(old, 2), UBound(iNM, 2))
                    iNM(d, h) = old(d, h)
                Next h
            Next d
        End Sub
    End Structure

    'クラス・教室・科目・先生の組
    Public Structure ClassRoomSlot
        ''' <summary>
        ''' These are ids into Class_Renamed, Room, Lesson and Teach. A value of 0 is skipped by
        ''' sCellAdd, and RemoveCRLT never matches on it.
        ''' </summary>
        Dim intC As Integer     'クラス
        Dim intR As Integer     '教室
        Dim intL As Integer     '科目
        Dim intT As Integer     '先生
        Dim intSQ As Integer    '科目内の通し番号
        ''' <summary>
        ''' Position k (read with Mid, counting from 1) belongs to koma number k. Because it is an
        ''' array, it is shared when a ClassRoomSlot is copied. The ide writer stores it as text,
        ''' and the reader gives each row its own array.
        ''' </summary>
        Dim jFlg() As Char      'その行が加わるコマに "○"
    End Structure

    'クラスと教室
    Public Structure tblClass
        ''' <summary>
        ''' Used both for classes (Class_Renamed) and rooms (Room). The ide file writes both with
        ''' the same 13 fields.
        ''' </summary>
        Dim strName As String
        Dim strName1 As String
        Dim strName2 As String
        Dim intNum As Integer
        Dim intRoom As Integer
        Dim intLEN As Integer
        Dim lngColor As Integer
        Dim strZoku1 As String  '学年
        Dim strZoku2 As String
        Dim strZoku3 As String  '担任
        Dim strsCHOOL As String '学校区分
        Dim iOPT As NameTable
        Dim intSpecialP As Integer

        '配列だけを用意する (入っている値は残す)
        Public Sub Initialize()
            ' The grid is allocated only when it is missing, so calling this again keeps the
            ' existing values.
            If iOPT.iNM Is Nothing Then iOPT.Initialize()
        End Sub

        Public Function Clones() As tblClass
            ' Me copies the structure, but iOPT.iNM would still be the same array. Cloning it lets
            ' the copy be edited without touching the original. Strings need no copy because they
            ' cannot change.
            Clones = Me
            If iOPT.iNM IsNot Nothing Then Clones.iOPT.iNM = CType(iOPT.iNM.Clone, Integer(,))
        End Function
    End Structure

    '科目
    Public Structure tblLesson
        Dim strName As String
        Dim strName1 As String
        Dim strName2 As String
        Dim intNum As Integer
        Dim intRoom As Integer
        Dim lngColor As Integer
        Dim strZoku2 As String
        Dim int2PDay As Integer

        Public Sub Initialize()
            ' Every field is reset.
            strName = "" : strName1 = "" : strName2 = "" : strZoku2 = ""
            intNum = 0 : intRoom = 0 : lngColor = 0 : int2PDay = 0
        End Sub
    End Structure

    '先生
    Public Structure tblTeach
        Dim strName As String
        Dim strName1 As String
        Dim strName2 As String
        Dim intNum As Integer
        Dim intRoom As Integer  '担任クラス
        Dim intLEN As Integer
        Dim lngColor As Integer
        Dim strZoku2 As String
        Dim strZoku4 As String
        Dim strZoku5 As String
        Dim strZoku6 As String
        Dim optRENZOK As Integer
        Dim opt1JKN As Integer
        Dim optMAX As Integer
        Dim optRENs As Integer
        Dim optRENBRK As Integer
        Dim optNJKN As Integer
        Dim opt1JKin As Integer
        Dim optGOZEN As Integer
        Dim optONAJ As Integer
        Dim optTCLSRen As Integer
        Dim optSameGakunen As Integer
        Dim optSameSchool As Integer

        Public Sub Initialize()
            ' intLEN starts at 1 rather than 0. The opt settings are not touched here, so on a
            ' freshly ReDim'd array they are still 0.
            strName = "" : strName1 = "" : strName2 = ""
            strZoku2 = "" : strZoku4 = "" : strZoku5 = "" : strZoku6 = ""
            intNum = 0 : intRoom = 0 : intLEN = 1 : lngColor = 0
        End Sub
    End Structure

    '学事の出力項目
    Public Structure tblGakujiOpt
        Dim iNum As Integer
        Dim iJUN As Integer
        Dim FLG As Integer
    End Structure

    Public Sub InitTbClass(ByRef tbl() As tblClass)
        ' Index 0 is initialized too, although the loaders and the writer use only 1..count.
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next i
    End Sub

    Public Sub InitTbLesson(ByRef tbl() As tblLesson)
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next i
    End Sub

    Public Sub InitTbTeach(ByRef tbl() As tblTeach)
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next i
    End Sub

    Public Function FileExists(ByVal strPath As String) As Boolean
        Return System.IO.File.Exists(strPath)
    End Function

    Public gstrGetPath As String
    Public gstrGetFile As String

    ''' <summary>
    ''' Filled at 1..gintClass. The readers and the writer never use element 0.
    ''' </summary>
    Public Class_Renamed() As tblClass
    Public Room() As tblClass
    Public Lesson() As tblLesson
    Public Teach() As tblTeach
    ''' <summary>
    ''' gintClass, gintRoom, gintLesson and gintTeach hold the last used index of each table and
    ''' serve as the upper bound of every loop over them.
    ''' </summary>
    Public gintClass As Integer
    Public gintRoom As Integer
    Public gintLesson As Integer
    Public gintTeach As Integer
    ''' <summary>
    ''' Counts of JUGYO and Sentaku. The loaders allocate each array one element larger than its
    ''' count.
    ''' </summary>
    Public gintJyugyo As Integer
    Public gintSJyugyo As Integer
    ''' <summary>
    ''' Grids are sized to the larger of these and gintDayMAX or gintHourMAX, so they never fall
    ''' below 0..14 by 0..16.
    ''' </summary>
    Public gintDay As Integer
    Public gintHour As Integer
    Public gintKihon As NameTable
    Public gintMASK As NameTable
    ''' <summary>
    ''' Declared at 0..14 and 0..16. The loaders call InitDayAndHour, then store names at 1..gintDay
    ''' and 1..gintHour.
    ''' </summary>
    Public gstrDay(gintDayMAX) As String
    Public gstrHour(gintHourMAX) As String
    Public gstrPrintDATE(gintDayMAX) As String
    Public gstrCSVDATE(gintDayMAX) As String
    Public gintobiNum(16, 17) As Integer
    Public gintGakujiOpt(18) As tblGakujiOpt
    Public F_CRLT_LimitDHCRLT As ClassRoomSlot
    '---- 設定と状態
    Public F_Int_LimitAlwaysViewUI, F_Int_LimitDHType, GIntSortTypeOfNokori, GInt_DoNotShowRedYellow, GintAfter_CLAB, GintAfter_TEAB As Integer
    ''' <summary>
    ''' GintFileState is written and read as the STATE line of the ide file, and it is set to 0
    ''' after an old-format load.
    ''' </summary>
    Public GintFileState, GintMoveWithXButtonWheel, GintNoOverHiruyasumi, GintTiltWheel, JyugyoYSize, SentakYSize As Integer
    Public TeianYSize, MojFLGC, MojFLGL, MojFLGR, MojFLGT, RyakFLGC As Integer
    Public RyakFLGL, RyakFLGR, RyakFLGT, SViewFLG, ViewNFont, ViewSXPic As Integer
    Public ViewSYPic, errJUGYO, errSJUGYO, gSPFlg, gSPFlg2, gSPFlgDG As Integer
    Public gSPFlgS, gSPFlgUnlockAll, gcurPoint, gflgDO, giRecentNumMAX, giRecentNumber As Integer
    Public gintABC, gintAIRENDO, gintAtoBMAX, gintCHUDAN, gintClassMASK, gintCores As Integer
    Public gintDAME, gintFRAME, gintFontRatio, gintFontRatiov2, gintFontRatiov3, gintGuideFLG As Integer
    Public gintGuideMSG, gintGuideMSGB, gintGuideNum, gintHiruyasumi, gintIdoSel, gintJOHOV As Integer
    ''' <summary>
    ''' sJSSETALL sets gintKOMA and gintNOKORI to 0 before the lessons are placed again.
    ''' </summary>
    Public gintKOMA, gintLCNT, gintLSPCNT, gintLessonMASK, gintModeFLG, gintNOKORI As Integer
    Public gintNOKORISJ, gintNoTndm, gintONAJI, gintONAJIJS, gintONAJIJSEN, gintOPT1JKI As Integer
    Public gintOPT1JKN, gintOPTAfterCLMAX, gintOPTAfterTEMAX, gintOPTKamMAX, gintOPTCHO, gintOPTDBLV As Integer
    Public gintOPTDbl, gintOPTGOZEN, gintOPTMAX, gintOPTMAdd, gintOPTMC, gintOPTML As Integer
    Public gintOPTMR, gintOPTMSAdd, gintOPTMT, gintOPTMdbl, gintOPTREN, gintOPTRENBRK As Integer
    Public gintOPTYOKO, gintOSIDASI, gintOSIDASIRoom, gintObiDay, gintObiHour, gintObiMax As Integer
    Public gintObiStart, gintRENDO, gintResolution, gintSEIGEN, gintSIKO, gintSINTYOK As Integer
    Public gintSMASK, gintSPv3, gintSSName, gintSWide, gintSaveAuto, gintSenClsflg As Integer
    Public gintSenflg, gintTCLSRen, gintTEIAN, gintTEIANColor, gintTEIANV, gintTeachMASK As Integer
    ''' <summary>
    ''' gintUpdateFlg is set to 1 when an old-format file is opened.
    ''' </summary>
    Public gintTryLIMIT, gintUpdateFlg, pC1416FLG, pL1416FLG, pR1416FLG, pT1416FLG As Integer
    Public popCINDEX, popJINDEX, popLINDEX, popRINDEX, popSAINDEX, popSENNO As Integer
    Public popSINDEX, popTINDEX, cutCFLG, cutJFLG, cutLFLG, cutRFLG As Integer
    Public cutSAFLG, cutSFLG, cutTFLG As Integer
    '---- 表示の大きさ
    Public ViewXFC, ViewXFC2, ViewXFL, ViewXFL2, ViewXFR, ViewXFR2 As Integer
    Public ViewXFS, ViewXFT, ViewXFT2, ViewXFT3, ViewXFT3V, ViewXFTK As Integer
    Public ViewXFTV, ViewXFV, ViewXFVT, ViewXpC, ViewXpC2 As Integer
    Public ViewXpL, ViewXpL2, ViewXpR, ViewXpR2, ViewXpS, ViewXpT As Integer
    Public ViewXpT2, ViewXpT3V, ViewXpTK, ViewXpTV, ViewXpV As Integer
    Public ViewXpVT, ViewYFC, ViewYFC2, ViewYFL, ViewYFL2, ViewYFR As Integer
    Public ViewYFR2, ViewYFS, ViewYFT, ViewYFT2, ViewYFT3, ViewYFT3V As Integer
    Public ViewYFTK, ViewYFTV, ViewYFV, ViewYFVT, ViewYpC, ViewYpC2 As Integer
    Public ViewYpL, ViewYpL2, ViewYpR, ViewYpR2, ViewYpS, ViewYpT As Integer
    Public ViewYpT2, ViewYpT3, ViewYpT3V, ViewYpTK, ViewYpTV, ViewYpV As Integer
    Public ViewYpVT As Integer
    '---- 名前とパス
    Public GSTRLHRname, GstrNameOfHelpP, gstrAplPath, gstrDESTPATH, gstrDataFileName, gstrDataPathName As String
    Public gstrGakkoFLG, gstrOptReg, gstrOptionSettei, gstrSavePath, gstrUsrID As String
    '---- 表と配列
    Public gstrYOUBI(14) As String
    Public gstrNEN(19) As String
    Public glngNENColor(19) As Integer
    Public glngColorTBL(32) As Integer
    Public gstrColor(32) As String
    Public gstrNumABC(26) As String
    Public SAViewFLG(6) As Integer
    Public gintObiFD(6), gintObiFH(6), gintObiGD(6) As Integer
    Public gstrObiFL(6), gstrObiGL(6) As String
    Public gstrAtoB(100, 2) As String
    Public gstrGuideMES(20) As String
    Public Tjikan(,) As Integer
    ''' <summary>
    ''' sGetOPT allocates these as (3, count). Only rows 1..3 of columns 1..count are used, and
    ''' sPutOPT writes them back one column per line.
    ''' </summary>
    Public gintOPTKam(,) As Integer
    Public gintOPTAfterCLs(,) As Integer
    Public gintOPTAfterTEs(,) As Integer
    Public wkAfterCLTEs(,) As Integer
    Public popClass As tblClass
    Public popInClass As tblIN2020
    Public F_Bol_LimitAll As Boolean
    Public GSngSysFntHRatio As Single
    Public ClsO(63) As Bitmap
    Public SinG(7) As Bitmap
    Public SinK(7) As Bitmap
    Public CURico As Icon
    Public CurBring, PictIcnDrg, PictIcnMou As Cursor
    Public PRCHelp As Process
    Public PINFHelp As ProcessStartInfo
    'クラス名を作るときの番号の文字 (1 から)
    Public gstrNumNM() As String = {"", "１", "２", "３", "４", "５", "６", "７", "８", "９", "１０", "１１", "１２", "１３", "１４", "１５", "１６", "１７", "１８", "１９", "２０"}
    Public gstrNumGN() As String = {"", "一", "二", "三", "四", "五", "六", "七", "八", "九", "十", "十一", "十二", "十三", "十四", "十五", "十六", "十七", "十八", "十九", "二十"}
    ''' <summary>
    ''' Letters for 1..26, with the same empty element 0.
    ''' </summary>
    Public gstrNumAB() As String = {"", "Ａ", "Ｂ", "Ｃ", "Ｄ", "Ｅ", "Ｆ", "Ｇ", "Ｈ", "Ｉ", "Ｊ", "Ｋ", "Ｌ", "Ｍ", "Ｎ", "Ｏ", "Ｐ", "Ｑ", "Ｒ", "Ｓ", "Ｔ", "Ｕ", "Ｖ", "Ｗ", "Ｘ", "Ｙ", "Ｚ"}

End Module
