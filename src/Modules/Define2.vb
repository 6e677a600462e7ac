'時間割の授業表とコマ表
Module Define2

    '授業スロット、コマの授業１件
    Public Structure tblNKJH
        Dim intNum As Integer   '授業番号 (intHOPT < 29 は JUGYO、> 29 は Sentaku)
        Dim intKnum As Integer  'コマ番号
        ''' <summary>
        ''' Slots with the same value form a group that sJSetRun places, or lists as unplaced,
        ''' together.
        ''' </summary>
        Dim intJnum As Integer  '連続のまとまり番号
        ''' <summary>
        ''' Stored as Short. sJSetRun adds 30 to elective values of 29 or less before they reach the
        ''' grids.
        ''' </summary>
        Dim intHOPT As Short    '保護レベル (20 以上 (選択は 40 以上) は確定)
    End Structure

    '１日１時限のコマ
    Public Structure tblINDH2020
        ''' <summary>
        ''' Counts the entries at 1..IntNumZero. Element 0 of IntNKJH_AR is never used.
        ''' </summary>
        Dim IntNumZero As Integer           '使用中の件数
        Dim IntNKJH_AR() As tblNKJH         '1..IntNumZero

        Public Sub Initialize()
            IntNumZero = 0
            ' Leaves room for entries 1..gintNKJHMAX. sCellAdd grows the array when it is full.
            ReDim IntNKJH_AR(gintNKJHMAX)
        End Sub
    End Structure

    'クラス、教室、科目、先生ごとの日×時限のコマ表
    Public Structure tblIN2020
        ''' <summary>
        ''' Jagged as DDHH(day)(hour), with each day holding its own array.
        ''' </summary>
        Dim DDHH()() As tblINDH2020

        Public Sub Initialize()
            Dim d As Integer, h As Integer
            ' At least 0..14 days by 0..16 hours, more when gintDay or gintHour is larger, the
            ' same rule as NameTable.
            ReDim DDHH(Math.Max(gintDayMAX, gintDay))
            For d = 0 To DDHH.Length - 1
                ReDim DDHH(d)(Math.Max(gintHourMAX, gintHour))
                For h = 0 To DDHH(d).Length - 1
                    DDHH(d)(h).Initialize()
                Next h
            Next d
        End Sub

        Public Function Clones() As tblIN2020
            Dim d As Integer, h As Integer
            ' Copying Me alone would share every inner array, so each level (days, hours, entries)
            ' is cloned. Entries are structures of numbers, so the result shares nothing with the
            ' original.
            Clones = Me
            If DDHH Is Nothing Then Exit Function
            Clones.DDHH = CType(DDHH.Clone, tblINDH2020()())
            For d = 0 To DDHH.Length - 1
                Clones.DDHH(d) = CType(DDHH(d).Clone, tblINDH2020())
                For h = 0 To DDHH(d).Length - 1
                    If DDHH(d)(h).IntNKJH_AR IsNot Nothing Then Clones.DDHH(d)(h).IntNKJH_AR = CType(DDHH(d)(h).IntNKJH_AR.Clone, tblNKJH())
                Next h
            Next d
        End Function
    End Structure

    '授業 (JUGYO) と選択合同展開ＴＴ授業 (Sentaku)
    Public Structure TblAllJYUGYO
        Dim strName As String
        Dim strName1 As String
        Dim strName2 As String
        Dim intNum As Integer
        ''' <summary>
        ''' Slots in use are 1..numMAX. Initialize gives the slot arrays indices 0..32.
        ''' </summary>
        Dim numMAX As Integer           'スロット数
        Dim numMAXRoom As Integer
        Dim intCRLTMAX As Integer       '選択の行数
        Dim CRLT() As ClassRoomSlot     'JUGYO は CRLT(0)、Sentaku は 1..intCRLTMAX
        Dim intDnum() As Integer        '各スロットの曜日 (0 = 未配置)
        Dim intHnum() As Integer        '各スロットの時限 (0 = 未配置)
        Dim intNKJH() As tblNKJH
        Dim intRCin() As Integer
        Dim iOPT(,) As Integer
        Dim intIdeaNum As Integer
        Dim intLHRNum As Integer
        Dim intWARIN As Integer
        Dim intLinkNum As Integer
        Dim intSpecialP As Integer
        Dim AvailableDays() As Integer

        Public Sub Initialize()
            strName = "" : strName1 = "" : strName2 = ""
            intNum = 0 : numMAX = 0 : numMAXRoom = 0 : intCRLTMAX = 0
            ' usZMAX - 1 gives indices 0..32. Slot 0 is unused, and CRLT(0) holds a regular
            ' lesson's ids.
            ReDim CRLT(usZMAX - 1)
            ReDim intDnum(usZMAX - 1)
            ReDim intHnum(usZMAX - 1)
            ReDim intNKJH(usZMAX - 1)
            ReDim intRCin(usZMAX - 1)
            ReDim iOPT(Math.Max(gintDayMAX, gintDay), Math.Max(gintHourMAX, gintHour))
            intIdeaNum = 0 : intLHRNum = 0 : intWARIN = 0 : intLinkNum = 0 : intSpecialP = 0
            ' Nothing stands for "no list". The writer stores it as an empty field, and the reader
            ' keeps Nothing for an empty field.
            AvailableDays = Nothing
        End Sub

        ''' <summary>
        ''' 行を外す。-2 該当なし、-1 初期化が必要、0 行が残らない、1 以上 残りの行数。
        ''' 配列の中だけを書き換える (呼び出し側は写しで呼ぶため)。
        ''' </summary>
        Public Function RemoveCRLT(ByVal slot As ClassRoomSlot) As Integer
            ' A row is dropped when any of its nonzero ids equals the same field of slot. For
            ' example, a slot with intT = 5 and its other ids 0 removes every row for teacher 5.
            ' Kept rows move to the front in their original order.
            Dim i As Integer, n As Integer = 0
            If CRLT Is Nothing Then Return -1
            For i = 1 To intCRLTMAX
                If (CRLT(i).intC <> 0 AndAlso CRLT(i).intC = slot.intC) OrElse (CRLT(i).intL <> 0 AndAlso CRLT(i).intL = slot.intL) OrElse (CRLT(i).intR <> 0 AndAlso CRLT(i).intR = slot.intR) OrElse (CRLT(i).intT <> 0 AndAlso CRLT(i).intT = slot.intT) Then
                Else
                    n += 1
                    CRLT(n) = CRLT(i)
                End If
            Next i
            ' Nothing matched, so the array is left exactly as it was.
            If n = intCRLTMAX Then Return -2
            ' Rows after the kept ones are cleared to all zeros, which AllSJ_PrepareAI uses to
            ' recount. intCRLTMAX itself is not changed here.
            For i = n + 1 To intCRLTMAX
                CRLT(i) = New ClassRoomSlot
            Next i
            Return n
        End Function
    End Structure

    ''' <summary>
    ''' The readers allocate one element more than the count and fill 1..count.
    ''' </summary>
    Public JUGYO() As TblAllJYUGYO      '授業
    Public Sentaku() As TblAllJYUGYO    '選択合同展開ＴＴ授業
    ''' <summary>
    ''' Indexed by class, room, lesson and teacher number. sJSSETALL rebuilds all four.
    ''' </summary>
    Public InClass2020() As tblIN2020
    Public InRoom2020() As tblIN2020
    Public InLesson2020() As tblIN2020
    Public InTeach2020() As tblIN2020

    Public Sub InitTbJYUGYO(ByRef tbl() As TblAllJYUGYO)
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next i
    End Sub

    Public Sub InitTbGOUDO(ByRef tbl() As TblAllJYUGYO)
        InitTbJYUGYO(tbl)
    End Sub

    Public Sub InitTbINand2(ByRef tbl() As tblIN2020)
        For i As Integer = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next i
    End Sub

    '授業１件の写し (配列も別に持つ)
    Public Function tJYUGYOClones(ByVal src As TblAllJYUGYO) As TblAllJYUGYO
        ' Each array is cloned so the copy can be edited apart from src. Array.Clone copies the
        ' ClassRoomSlot structures one by one, so their jFlg arrays are still the ones in src.
        tJYUGYOClones = src
        If src.CRLT IsNot Nothing Then tJYUGYOClones.CRLT = CType(src.CRLT.Clone, ClassRoomSlot())
        If src.intDnum IsNot Nothing Then tJYUGYOClones.intDnum = CType(src.intDnum.Clone, Integer())
        If src.intHnum IsNot Nothing Then tJYUGYOClones.intHnum = CType(src.intHnum.Clone, Integer())
        If src.intNKJH IsNot Nothing Then tJYUGYOClones.intNKJH = CType(src.intNKJH.Clone, tblNKJH())
        If src.intRCin IsNot Nothing Then tJYUGYOClones.intRCin = CType(src.intRCin.Clone, Integer())
        If src.iOPT IsNot Nothing Then tJYUGYOClones.iOPT = CType(src.iOPT.Clone, Integer(,))
        If src.AvailableDays IsNot Nothing Then tJYUGYOClones.AvailableDays = CType(src.AvailableDays.Clone, Integer())
    End Function

End Module
