Imports System.IO

'時間割データファイル (.ide / .idex) と以前の形式 (.idd) の読み書き。形式は README にある
Module IdeFile

    ''' <summary>
    ''' funGetIdeFile rejects a file whose first line is not exactly this text.
    ''' </summary>
    Private Const IDE_HEAD As String = "IDE"

    ''' <summary>
    ''' Set_tNen builds this in class order, without duplicates.
    ''' </summary>
    Public tNen() As String     '学年の一覧 (Set_tNen)

    '---------------------------------------------------------------- 書く
    Private Sub sPut(ByVal w As TextWriter, ByVal ParamArray v() As Object)
        ' The reader splits each line on tabs, so the number and order of values here must match
        ' the reader for that line. A value that itself contains tabs reads back as several
        ' fields.
        w.WriteLine(String.Join(vbTab, Array.ConvertAll(v, Function(x) CStr(x))))
    End Sub

    Private Function fstrCRLT(ByVal c As ClassRoomSlot) As String
        ' Written as C,R,L,T,SQ. fGetCRLT also accepts the four-value form without SQ.
        Return c.intC & "," & c.intR & "," & c.intL & "," & c.intT & "," & c.intSQ
    End Function

    Private Sub sPutJyugyo(ByVal w As TextWriter, ByVal J As TblAllJYUGYO)
        Dim z As Integer
        ' Fields 0..12 are fixed, field 13 is CRLT(0), and slot z follows at 13 + z, which are the
        ' positions fGetJyugyo reads. For example, numMAX 3 gives 17 fields.
        Dim v As New List(Of Object) From {J.strName, J.strName1, J.strName2, J.intNum, J.numMAX, J.numMAXRoom, J.intCRLTMAX, J.intIdeaNum, J.intLHRNum, J.intWARIN, J.intLinkNum, J.intSpecialP,
            If(J.AvailableDays Is Nothing, "", String.Join(",", J.AvailableDays)), fstrCRLT(J.CRLT(0))}
        For z = 1 To J.numMAX
            ' Six comma-separated values per slot: day, hour, koma, group, protection level and
            ' intRCin.
            v.Add(J.intDnum(z) & "," & J.intHnum(z) & "," & J.intNKJH(z).intKnum & "," & J.intNKJH(z).intJnum & "," & J.intNKJH(z).intHOPT & "," & J.intRCin(z))
        Next z
        sPut(w, v.ToArray)
    End Sub

    ''' <summary>
    ''' 時間割データを書く。0 = 書けた。
    ''' </summary>
    Public Function fintPutIdeFile(ByVal strPath As String) As Integer
        Dim i As Integer, r As Integer
        Try
            ' Writes UTF-8 without a byte order mark, matching the UTF-8 reader. False means an
            ' existing file is overwritten.
            Using w As New StreamWriter(strPath, False, New System.Text.UTF8Encoding(False))
                w.WriteLine(IDE_HEAD)
                ' Sections follow the fixed order STATE, DAY, HOUR, KIHON, CLASS, ROOM, LESSON,
                ' TEACH, JUGYO, SENTAKU, OPTKAM, OPTCL, OPTTE. funGetIdeFile checks the keys in
                ' exactly this sequence.
                sPut(w, "STATE", GintFileState)
                ' The names are joined into one value that already contains tabs, so the line
                ' reads back as the key, the count and one field per name. With gintDay 5, the
                ' reader sees f(0) = 5 and the names in f(1)..f(5).
                sPut(w, "DAY", gintDay, String.Join(vbTab, gstrDay, 1, gintDay))
                sPut(w, "HOUR", gintHour, String.Join(vbTab, gstrHour, 1, gintHour))
                sPut(w, "KIHON", fstriNMComp(gintKihon))
                sPut(w, "CLASS", gintClass)
                For i = 1 To gintClass
                    With Class_Renamed(i)
                        sPut(w, .strName, .strName1, .strName2, .intNum, .intRoom, .intLEN, .lngColor, .strZoku1, .strZoku2, .strZoku3, .strsCHOOL, .intSpecialP, fstriNMComp(.iOPT))
                    End With
                Next i
                sPut(w, "ROOM", gintRoom)
                For i = 1 To gintRoom
                    With Room(i)
                        sPut(w, .strName, .strName1, .strName2, .intNum, .intRoom, .intLEN, .lngColor, .strZoku1, .strZoku2, .strZoku3, .strsCHOOL, .intSpecialP, fstriNMComp(.iOPT))
                    End With
                Next i
                sPut(w, "LESSON", gintLesson)
                For i = 1 To gintLesson
                    With Lesson(i)
                        sPut(w, .strName, .strName1, .strName2, .intNum, .intRoom, .lngColor, .strZoku2, .int2PDay)
                    End With
                Next i
                sPut(w, "TEACH", gintTeach)
                For i = 1 To gintTeach
                    With Teach(i)
                        sPut(w, .strName, .strName1, .strName2, .intNum, .intRoom, .intLEN, .lngColor, .strZoku2, .strZoku4, .strZoku5, .strZoku6, .optRENZOK, .opt1JKN, .optMAX, .optRENs, .optRENBRK, .optNJKN, .opt1JKin, .optGOZEN, .optONAJ, .optTCLSRen, .optSameGakunen, .optSameSchool)
                    End With
                Next i
                sPut(w, "JUGYO", gintJyugyo)
                For i = 1 To gintJyugyo
                    sPutJyugyo(w, JUGYO(i))
                Next i
                sPut(w, "SENTAKU", gintSJyugyo)
                For i = 1 To gintSJyugyo
                    sPutJyugyo(w, Sentaku(i))
                    For r = 1 To Sentaku(i).intCRLTMAX
                        ' Each elective line is followed by its intCRLTMAX rows, each holding the
                        ' slot ids and the jFlg text.
                        sPut(w, fstrCRLT(Sentaku(i).CRLT(r)), New String(Sentaku(i).CRLT(r).jFlg))
                    Next r
                Next i
                sPutOPT(w, "OPTKAM", gintOPTKam, gintOPTKamMAX)
                sPutOPT(w, "OPTCL", gintOPTAfterCLs, gintOPTAfterCLMAX)
                sPutOPT(w, "OPTTE", gintOPTAfterTEs, gintOPTAfterTEMAX)
            End Using
            Return 0
        Catch ex As Exception
            MsgBox(strPath & " に書き込めませんでした。", MsgBoxStyle.Critical, "エラーメッセージ")
            Return 1
        End Try
    End Function

    Private Sub sPutOPT(ByVal w As TextWriter, ByVal strKey As String, ByVal tbl(,) As Integer, ByVal intMAX As Integer)
        ' A key line with the count, then one line per column 1..count holding rows 1..3.
        sPut(w, strKey, intMAX)
        For i As Integer = 1 To intMAX
            sPut(w, tbl(1, i), tbl(2, i), tbl(3, i))
        Next i
    End Sub

    '---------------------------------------------------------------- 読む
    '次の行をタブで分ける。strKey があれば先頭がそれでなければならない
    Private Function fGetFields(ByVal L() As String, ByRef p As Integer, Optional ByVal strKey As String = "") As String()
        ' p moves on even when the key check fails afterwards. Reading past the last line throws,
        ' and the caller's Try turns that into a failed load.
        Dim f() As String = L(p).Split(CChar(vbTab))
        p = p + 1
        If strKey = "" Then Return f
        If f(0) <> strKey Then Throw New InvalidDataException(strKey)
        Return f.Skip(1).ToArray
    End Function

    Private Function fGetCRLT(ByVal s As String) As ClassRoomSlot
        Dim v() As String = s.Split(","c)
        fGetCRLT.intC = CInt(v(0))
        fGetCRLT.intR = CInt(v(1))
        fGetCRLT.intL = CInt(v(2))
        fGetCRLT.intT = CInt(v(3))
        ' jFlg is left unset here; the callers fill it.
        If v.Length > 4 Then fGetCRLT.intSQ = CInt(v(4))
    End Function

    Private Function fGetClass(ByVal f() As String) As tblClass
        ' Field positions 0..12 match what fintPutIdeFile writes for classes and rooms.
        fGetClass.strName = f(0) : fGetClass.strName1 = f(1) : fGetClass.strName2 = f(2)
        fGetClass.intNum = CInt(f(3)) : fGetClass.intRoom = CInt(f(4)) : fGetClass.intLEN = CInt(f(5)) : fGetClass.lngColor = CInt(f(6))
        fGetClass.strZoku1 = f(7) : fGetClass.strZoku2 = f(8) : fGetClass.strZoku3 = f(9) : fGetClass.strsCHOOL = f(10)
        fGetClass.intSpecialP = CInt(f(11))
        fGetClass.iOPT = fstriNMExpand(f(12))
    End Function

    Private Function fGetJyugyo(ByVal f() As String) As TblAllJYUGYO
        Dim J As TblAllJYUGYO, z As Integer, v() As String
        ' Initialize runs first so the slot arrays exist at 0..32 before they are filled.
        J.Initialize()
        J.strName = f(0) : J.strName1 = f(1) : J.strName2 = f(2)
        J.intNum = CInt(f(3)) : J.numMAX = CInt(f(4)) : J.numMAXRoom = CInt(f(5)) : J.intCRLTMAX = CInt(f(6))
        J.intIdeaNum = CInt(f(7)) : J.intLHRNum = CInt(f(8)) : J.intWARIN = CInt(f(9)) : J.intLinkNum = CInt(f(10)) : J.intSpecialP = CInt(f(11))
        ' An empty field leaves AvailableDays as Nothing.
        If f(12) <> "" Then J.AvailableDays = Array.ConvertAll(f(12).Split(","c), Function(x) CInt(x))
        J.CRLT(0) = fGetCRLT(f(13))
        ' CRLT grows only when there are more rows than 0..32 can hold: 40 rows give 0..40.
        ' funGetIdeFile reads the rows themselves from the lines that follow.
        If J.intCRLTMAX >= J.CRLT.Length Then ReDim Preserve J.CRLT(J.intCRLTMAX)
        For z = 1 To J.numMAX
            v = f(13 + z).Split(","c)
            J.intDnum(z) = CInt(v(0)) : J.intHnum(z) = CInt(v(1))
            J.intNKJH(z).intKnum = CInt(v(2)) : J.intNKJH(z).intJnum = CInt(v(3)) : J.intNKJH(z).intHOPT = CShort(v(4))
            J.intRCin(z) = CInt(v(5))
        Next z
        Return J
    End Function

    Private Sub sGetOPT(ByVal L() As String, ByRef p As Integer, ByVal strKey As String, ByRef tbl(,) As Integer, ByRef intMAX As Integer)
        Dim f() As String
        ' The count comes from the key line. tbl is then allocated as (3, count) and filled one
        ' column per line.
        intMAX = CInt(fGetFields(L, p, strKey)(0))
        ReDim tbl(3, intMAX)
        For i As Integer = 1 To intMAX
            f = fGetFields(L, p)
            tbl(1, i) = CInt(f(0)) : tbl(2, i) = CInt(f(1)) : tbl(3, i) = CInt(f(2))
        Next i
    End Sub

    ''' <summary>
    ''' 時間割データ (.ide / .idex) を表に読み、コマ表を作り直す。0 = 読めた。
    ''' </summary>
    Public Function funGetIdeFile(ByVal strPath As String) As Integer
        Dim L() As String, f() As String, f2() As String
        ' p starts at 1 because L(0) is the header, which is checked first.
        Dim p As Integer = 1, i As Integer, r As Integer
        Try
            L = File.ReadAllLines(strPath, System.Text.Encoding.UTF8)
            If L.Length = 0 OrElse L(0) <> IDE_HEAD Then Throw New InvalidDataException(strPath)
            GintFileState = CInt(fGetFields(L, p, "STATE")(0))
            f = fGetFields(L, p, "DAY")
            f2 = fGetFields(L, p, "HOUR")
            gintDay = CInt(f(0))
            gintHour = CInt(f2(0))
            ' InitDayAndHour runs once both counts are known and before any names are stored.
            InitDayAndHour()
            For i = 1 To gintDay
                gstrDay(i) = f(i)
            Next i
            For i = 1 To gintHour
                gstrHour(i) = f2(i)
            Next i
            gintKihon = fstriNMExpand(fGetFields(L, p, "KIHON")(0))

            gintClass = CInt(fGetFields(L, p, "CLASS")(0))
            ' Each table is recreated at 0..count, initialized, and then overwritten at 1..count.
            ReDim Class_Renamed(gintClass) : InitTbClass(Class_Renamed)
            For i = 1 To gintClass
                Class_Renamed(i) = fGetClass(fGetFields(L, p))
            Next i
            gintRoom = CInt(fGetFields(L, p, "ROOM")(0))
            ReDim Room(gintRoom) : InitTbClass(Room)
            For i = 1 To gintRoom
                Room(i) = fGetClass(fGetFields(L, p))
            Next i
            gintLesson = CInt(fGetFields(L, p, "LESSON")(0))
            ReDim Lesson(gintLesson) : InitTbLesson(Lesson)
            For i = 1 To gintLesson
                f = fGetFields(L, p)
                Lesson(i).strName = f(0) : Lesson(i).strName1 = f(1) : Lesson(i).strName2 = f(2)
                Lesson(i).intNum = CInt(f(3)) : Lesson(i).intRoom = CInt(f(4)) : Lesson(i).lngColor = CInt(f(5))
                Lesson(i).strZoku2 = f(6) : Lesson(i).int2PDay = CInt(f(7))
            Next i
            gintTeach = CInt(fGetFields(L, p, "TEACH")(0))
            ReDim Teach(gintTeach) : InitTbTeach(Teach)
            For i = 1 To gintTeach
                f = fGetFields(L, p)
                With Teach(i)
                    .strName = f(0) : .strName1 = f(1) : .strName2 = f(2)
                    .intNum = CInt(f(3)) : .intRoom = CInt(f(4)) : .intLEN = CInt(f(5)) : .lngColor = CInt(f(6))
                    .strZoku2 = f(7) : .strZoku4 = f(8) : .strZoku5 = f(9) : .strZoku6 = f(10)
                    .optRENZOK = CInt(f(11)) : .opt1JKN = CInt(f(12)) : .optMAX = CInt(f(13)) : .optRENs = CInt(f(14))
                    .optRENBRK = CInt(f(15)) : .optNJKN = CInt(f(16)) : .opt1JKin = CInt(f(17)) : .optGOZEN = CInt(f(18))
                    .optONAJ = CInt(f(19)) : .optTCLSRen = CInt(f(20)) : .optSameGakunen = CInt(f(21)) : .optSameSchool = CInt(f(22))
                End With
            Next i
            gintJyugyo = CInt(fGetFields(L, p, "JUGYO")(0))
            ' One spare element beyond the count is allocated and initialized.
            ReDim JUGYO(gintJyugyo + 1) : InitTbJYUGYO(JUGYO)
            For i = 1 To gintJyugyo
                JUGYO(i) = fGetJyugyo(fGetFields(L, p))
            Next i
            gintSJyugyo = CInt(fGetFields(L, p, "SENTAKU")(0))
            ReDim Sentaku(gintSJyugyo + 1) : InitTbGOUDO(Sentaku)
            For i = 1 To gintSJyugyo
                Sentaku(i) = fGetJyugyo(fGetFields(L, p))
                ' The rows of each elective follow its own line, so they must be read before the
                ' next elective.
                For r = 1 To Sentaku(i).intCRLTMAX
                    f = fGetFields(L, p)
                    Sentaku(i).CRLT(r) = fGetCRLT(f(0))
                    Sentaku(i).CRLT(r).jFlg = f(1).ToCharArray
                Next r
            Next i
            sGetOPT(L, p, "OPTKAM", gintOPTKam, gintOPTKamMAX)
            sGetOPT(L, p, "OPTCL", gintOPTAfterCLs, gintOPTAfterCLMAX)
            sGetOPT(L, p, "OPTTE", gintOPTAfterTEs, gintOPTAfterTEMAX)
            ' Once everything is read, the grids and NOKORI are rebuilt from the loaded placement.
            sJSSETALL(True)
            Return 0
        Catch ex As Exception
            ' Any parse or read error, including a missing key or a bad number, ends here with
            ' result 1.
            MsgBox(strPath & " を時間割データとして読み込めませんでした。", MsgBoxStyle.Critical, "エラーメッセージ")
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' 以前の形式 (.idd) を読む。strSEL の文字 (H 曜日と時限、C クラスと教室、L 科目、T 先生、
    ''' S 選択合同展開ＴＴ授業、J 授業) の部分だけを読む。0 = 読めた。
    ''' </summary>
    Public Function subGetiddFILE(ByVal strPath As String, ByVal strSEL As String) As Integer
        ' strSec holds the letter from the most recent bracketed line; every plain line belongs to
        ' that section.
        Dim strSec As String = "", f() As String, i As Integer, z As Integer, d As Integer, h As Integer
        Try
            For Each strLine As String In File.ReadAllLines(strPath, System.Text.Encoding.UTF8)
                If strLine.StartsWith("[") Then
                    strSec = strLine.Trim("["c, "]"c)
                    ' When a selected section starts, its table is emptied with a count of 0, so
                    ' the lines below append from 1. Sections not named in strSEL keep their
                    ' tables, and their lines are skipped.
                    Select Case If(InStr(strSEL, strSec) > 0, strSec, "")
                        Case "C"
                            gintClass = 0 : ReDim Class_Renamed(0) : InitTbClass(Class_Renamed)
                            gintRoom = 0 : ReDim Room(0) : InitTbClass(Room)
                        Case "L"
                            gintLesson = 0 : ReDim Lesson(0) : InitTbLesson(Lesson)
                        Case "T"
                            gintTeach = 0 : ReDim Teach(0) : InitTbTeach(Teach)
                        Case "J"
                            gintJyugyo = 0 : ReDim JUGYO(1) : InitTbJYUGYO(JUGYO)
                        Case "S"
                            gintSJyugyo = 0 : ReDim Sentaku(1) : InitTbGOUDO(Sentaku)
                    End Select
                    Continue For
                End If
                If strLine.Trim = "" OrElse InStr(strSEL, strSec) = 0 Then Continue For
                f = strLine.Split(","c)
                Select Case strSec
                    Case "H"
                        ' The two values are the day and hour counts. Labels are generated: the
                        ' first character of gstrYOUBI(i) for each day, the number itself for each
                        ' hour, and KIHON starts blank.
                        gintDay = CInt(f(0))
                        gintHour = CInt(f(1))
                        InitDayAndHour()
                        For i = 1 To gintDay
                            gstrDay(i) = Strings.Left(gstrYOUBI(i), 1)
                        Next i
                        For i = 1 To gintHour
                            gstrHour(i) = CStr(i)
                        Next i
                        gintKihon = New NameTable(True)
                    Case "C"
                        ' An f(0) of "R" adds a room, and anything else adds a class. f(1) is the
                        ' name, with its narrow form in strName1; f(2) is the grade; f(3) holds
                        ' options handed to subiddOptSet.
                        Dim c As New tblClass
                        c.Initialize()
                        c.strName = f(1) : c.strName1 = StrConv(f(1), VbStrConv.Narrow) : c.strZoku1 = f(2) : c.intLEN = 1
                        subiddOptSet(c.iOPT, f(3), 0)
                        If f(0) = "R" Then
                            gintRoom += 1 : ReDim Preserve Room(gintRoom)
                            c.intNum = gintRoom : Room(gintRoom) = c
                        Else
                            gintClass += 1 : ReDim Preserve Class_Renamed(gintClass)
                            c.intNum = gintClass : Class_Renamed(gintClass) = c
                        End If
                    Case "L"
                        ' The name is the only field. Numbers follow the order in the file.
                        gintLesson += 1 : ReDim Preserve Lesson(gintLesson)
                        Lesson(gintLesson).Initialize()
                        Lesson(gintLesson).strName = f(0) : Lesson(gintLesson).strName1 = StrConv(f(0), VbStrConv.Narrow) : Lesson(gintLesson).intNum = gintLesson
                    Case "T"
                        ' f(1) goes into intRoom, which holds the homeroom class.
                        gintTeach += 1 : ReDim Preserve Teach(gintTeach)
                        Teach(gintTeach).Initialize()
                        Teach(gintTeach).strName = f(0) : Teach(gintTeach).strName1 = StrConv(f(0), VbStrConv.Narrow) : Teach(gintTeach).intNum = gintTeach
                        Teach(gintTeach).intRoom = CInt(f(1))
                    Case "J"
                        ' One spare element beyond the count, as in the ide reader.
                        gintJyugyo += 1 : ReDim Preserve JUGYO(gintJyugyo + 1)
                        JUGYO(gintJyugyo).Initialize() : JUGYO(gintJyugyo + 1).Initialize()
                        With JUGYO(gintJyugyo)
                            .intNum = gintJyugyo
                            ' The first four fields are class, room, lesson and teacher, joined
                            ' into the four-value form fGetCRLT accepts. f(4) is the slot count.
                            .CRLT(0) = fGetCRLT(f(0) & "," & f(1) & "," & f(2) & "," & f(3))
                            .numMAX = CInt(f(4))
                            For z = 1 To .numMAX
                                ' Each slot is its own group, with protection 10, which is below
                                ' the fixed level of 20.
                                .intNKJH(z).intKnum = z : .intNKJH(z).intJnum = z : .intNKJH(z).intHOPT = 10
                            Next z
                            '"S" の印 (52) のコマに順にスロットを確定で置く
                            subiddOptSetS(.iOPT, f(5), 1)
                            ' Marks are taken in order, hours 1..8 within each day 1..12, until
                            ' the slots run out. With numMAX 2 and marks at (1,3), (2,1) and
                            ' (3,4), slot 1 goes to day 1 hour 3, slot 2 to day 2 hour 1, and the
                            ' third mark is not used.
                            z = 0
                            For d = 1 To 12
                                For h = 1 To 8
                                    If .iOPT(d, h) = 52 AndAlso z < .numMAX Then
                                        z += 1 : .intDnum(z) = d : .intHnum(z) = h : .intNKJH(z).intHOPT = 20
                                    End If
                                Next h
                            Next d
                        End With
                    Case "S"
                        gintSJyugyo += 1 : ReDim Preserve Sentaku(gintSJyugyo + 1)
                        Sentaku(gintSJyugyo).Initialize() : Sentaku(gintSJyugyo + 1).Initialize()
                        With Sentaku(gintSJyugyo)
                            ' f(0) is the name and f(1) the slot count. Each later field is one
                            ' row.
                            .intNum = gintSJyugyo : .strName = f(0) : .numMAX = CInt(f(1))
                            For z = 1 To .numMAX
                                ' 30 is above 29, so sJSetRun leaves this value as it is.
                                .intNKJH(z).intKnum = z : .intNKJH(z).intJnum = z : .intNKJH(z).intHOPT = 30
                            Next z
                            ' For example, "name,3,1:2:3:4,5:0:6:7" gives 2 rows. Their colons
                            ' become commas, and each row gets jFlg "○○○", so it joins every koma.
                            .intCRLTMAX = f.Length - 2
                            For i = 1 To .intCRLTMAX
                                .CRLT(i) = fGetCRLT(f(i + 1).Replace(":", ","))
                                .CRLT(i).jFlg = New String("○"c, .numMAX).ToCharArray
                            Next i
                        End With
                End Select
            Next strLine
            ' The state is reset after every old-format load.
            GintFileState = 0
            sJSSETALL(True)
            Return 0
        Catch ex As Exception
            MsgBox(strPath & " を以前の時間割データとして読み込めませんでした。", MsgBoxStyle.Critical, "エラーメッセージ")
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' 最近使ったファイルを開く。コマンドラインのファイルと同じ手順 (読み込み、タイトル、一覧、表示)。
    ''' </summary>
    Public Function fintOpenDataFile(ByVal strPath As String) As Integer
        SeparatePathAndFile(strPath, gstrDataPathName, gstrDataFileName)
        gstrDESTPATH = strPath
        ' A case-insensitive check of the last three or four characters picks the new format for
        ' names ending in ide or idex. Anything else is read as the old format, with all six
        ' sections.
        If LCase(Right(gstrDataFileName, 3)) = "ide" Or LCase(Right(gstrDataFileName, 4)) = "idex" Then
            fintOpenDataFile = funGetIdeFile(strPath)
        Else
            fintOpenDataFile = subGetiddFILE(strPath, "HCLTSJ")
            ' On success the last character of the file name becomes "e", so x.idd becomes x.ide.
            ' gstrDESTPATH still holds the path that was opened.
            If fintOpenDataFile = 0 Then Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
            gintUpdateFlg = 1
        End If
        ' On failure the path and name are cleared, and the recent-file and display steps are
        ' skipped.
        If fintOpenDataFile <> 0 Then
            gstrDESTPATH = ""
            gstrDataFileName = ""
            Exit Function
        End If
        ' These steps run only after a successful load.
        subPutRecentFiles(strPath)
        RegSort(0)
        SetREPandTena()
    End Function

    '開始時に設定から読む: 最近使ったファイルの一覧と最後に開いたファイル
    Public Sub subGetReg(ByVal intMode As Integer)
        ' LastFile is read from the VB settings store, with an empty default.
        subGetRecentFiles()
        gstrLastFile = GetSetting("solvaNexT", "USER", "LastFile", "")
    End Sub

    'クラスの学年 (strZoku1) の一覧をクラスの順に作る
    Public Sub Set_tNen()
        ' Collects trimmed grade texts in order of first appearance: classes with "1", "1 " and
        ' "2" give {"1", "2"}. With no classes, tNen is an empty array.
        Dim lst As New List(Of String)
        For c As Integer = 1 To gintClass
            If Not lst.Contains(Trim(Class_Renamed(c).strZoku1)) Then lst.Add(Trim(Class_Renamed(c).strZoku1))
        Next c
        tNen = lst.ToArray
    End Sub

End Module
