' Works on module-level timetable tables: subiCTNSet reads the entries of one timetable cell,
' fills its ByRef outputs and passes each hit to subiCTNINC, which keeps iCTN as a
' most-recent-first list. The colour routines set lngColor on classes, rooms, lessons or teachers
' in two passes: an attribute match first, then a colour for each run of names that share a first
' character. Lesson and teacher colouring both rebuild gstrColor. subMakeClassRoom appends
' generated class records, and optionally paired rooms, and advances gintClass and gintRoom as it
' goes.
Option Strict Off
Option Explicit On

Partial Module MainAndSub


    ''' <summary>
    ''' Walks the entries of inTCR from IntNumZero down to 1 and loads the class, room, lesson and
    ''' teacher numbers of each entry into CC, RR, LL and TT, with the lesson in JJ and the
    ''' selection group in SS. iCRLTFlg chooses which number is pushed into iCTN and returned: 1
    ''' gives the class, 3 and 4 give the teacher, and 2 leaves j untouched. Because the loop runs
    ''' downward, the outputs and the result come from the lowest-index entry that set them.
    ''' </summary>
    Friend Function subiCTNSet(ByRef inTCR As Define2.tblINDH2020, ByVal vRoomNo(,) As Integer, ByRef iCRLTFlg As Integer, ByRef CC As Integer, ByRef RR As Integer, ByRef LL As Integer, ByRef TT As Integer, ByRef JJ As Integer, ByRef SS As Integer, Optional ByRef iCTN() As Integer = Nothing) As Integer

        Dim now_pos_RoomNo As Integer = 1
        Dim i As Integer, j As Integer, k As Integer

        ' TT, CC and RR are read here as keys before the loop overwrites them, and vRoomNo is read
        ' with the teacher key.
        Dim iT As Integer = TT
        Dim iC As Integer = CC, iR As Integer = RR
        For i = (inTCR).IntNumZero To 1 Step -1

            ' Entries with intHOPT below 29 are single lessons, and their fixed assignment comes
            ' from slot 0 of that lesson's CRLT list. Higher values name a selection group in
            ' Sentaku.
            If (inTCR).IntNKJH_AR(i).intHOPT < 29 Then '授業
                JJ = (inTCR).IntNKJH_AR(i).intNum
                '該当固定クラスコマを一つ設定
                CC = JUGYO(JJ).CRLT(0).intC
                RR = JUGYO(JJ).CRLT(0).intR
                LL = JUGYO(JJ).CRLT(0).intL
                TT = JUGYO(JJ).CRLT(0).intT
                ' SS is cleared, so it holds a group number only when a selection entry was the
                ' last one processed.
                SS = 0

                Select Case iCRLTFlg
                    Case 1

                        If iCTN IsNot Nothing Then subiCTNINC(CC, iCTN)
                        j = CC

                    Case 2

                    Case 3

                        If iCTN IsNot Nothing Then subiCTNINC(TT, iCTN)
                        j = TT

                    Case 4
                        If iCTN IsNot Nothing Then subiCTNINC(TT, iCTN)
                        j = TT

                        now_pos_RoomNo = vRoomNo(2, iT)
                End Select

            Else '選択科目クラスT
                ' For a selection entry, every CRLT row of the group is pushed into iCTN if its
                ' jFlg has ○ at position intKnum. j takes that row only when it matches the saved
                ' key.
                SS = inTCR.IntNKJH_AR(i).intNum

                For k = Sentaku(SS).intCRLTMAX To 1 Step -1
                    ' New String turns the jFlg characters into a string so Mid can pick the
                    ' one-based column intKnum. A column past the end gives an empty string, and
                    ' the row is skipped.
                    If Mid(New String(Sentaku(SS).CRLT(k).jFlg), inTCR.IntNKJH_AR(i).intKnum, 1) = "○" Then
                        JJ = 0 '選択の場合、代表講座無しのため
                        Select Case iCRLTFlg
                            Case 1
                                CC = Sentaku(SS).CRLT(k).intC
                                RR = Sentaku(SS).CRLT(k).intR
                                LL = Sentaku(SS).CRLT(k).intL
                                JJ = 0
                                If iCTN IsNot Nothing Then subiCTNINC(CC, iCTN)
                                ' With flag 1 the class becomes the result only when the row's
                                ' teacher equals iT. If several rows match, the row with the
                                ' lowest k wins.
                                If iT = Sentaku(SS).CRLT(k).intT Then
                                    j = CC
                                End If
                            Case 2
                            Case 3
                                RR = Sentaku(SS).CRLT(k).intR
                                LL = Sentaku(SS).CRLT(k).intL
                                TT = Sentaku(SS).CRLT(k).intT
                                JJ = 0
                                If iCTN IsNot Nothing Then subiCTNINC(TT, iCTN)
                                ' With flag 3 the teacher becomes the result only for the row
                                ' whose class equals the saved class key iC.
                                If iC = Sentaku(SS).CRLT(k).intC Then
                                    j = TT
                                End If
                            Case 4
                                CC = Sentaku(SS).CRLT(k).intC
                                LL = Sentaku(SS).CRLT(k).intL
                                TT = Sentaku(SS).CRLT(k).intT
                                JJ = 0
                                If iCTN IsNot Nothing Then subiCTNINC(TT, iCTN)
                                ' With flag 4 the teacher becomes the result only for the row
                                ' whose room equals the saved room key iR.
                                If iR = Sentaku(SS).CRLT(k).intR Then
                                    j = TT
                                End If
                        End Select
                    End If
                Next
            End If
        Next
        ' j is 0 unless a branch set it, for example when iCRLTFlg is 2 or outside 1 to 4, or when
        ' no selection row matched its key.
        Return j
    End Function

    ''' <summary>
    ''' Moves j to the front of the list iCTN(1..8), using iCTN(0) as a staging slot, so iCTN needs
    ''' indices 0 through 8. A zero j is ignored. If j is already first, nothing shifts. If j sits
    ''' lower in the list it is removed from there; if it is not in the list, the eighth entry drops
    ''' off.
    ''' </summary>
    Friend Sub subiCTNINC(ByRef j As Integer, ByRef iCTN() As Integer)

        If j = 0 Then Return
        iCTN(0) = j
        Dim k As Integer
        ' m starts at 0, so when j is already in slot 1 the shift loop below does not run.
        Dim m, n As Integer
        If iCTN(0) <> iCTN(1) Then
            m = 8
            ' The search runs from 8 downward and stops at the deepest copy of j. If there is no
            ' copy, m stays 8 and the last entry is discarded.
            For n = 8 To 1 Step -1
                If iCTN(0) = iCTN(n) Then
                    m = n
                    Exit For
                End If
            Next n
        End If
        ' Example: with list 5,3,7 and j = 7, m is 3. The shift copies 3 into slot 3, 5 into slot
        ' 2 and 7 from slot 0 into slot 1, leaving 7,5,3.
        For k = m To 1 Step -1
            iCTN(k) = iCTN(k - 1)
        Next k
    End Sub

    ''' <summary>
    ''' Colours every class in two passes. First, a class whose trimmed strZoku1 equals one of
    ''' gstrNEN(1..19) takes the matching glngNENColor. Then each class still at 0 takes
    ''' glngColorTBL(j), where j advances only when the name's first character differs from that of
    ''' the previous uncoloured class.
    ''' </summary>
    Friend Sub subColCset()
        Dim i As Integer, j As Integer, k As String
        For i = 1 To gintClass
            Class_Renamed(i).lngColor = 0
            If Trim(Class_Renamed(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Class_Renamed(i).strZoku1) = gstrNEN(j) Then
                        Class_Renamed(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If
        Next i

        k = ""
        j = 0
        For i = 1 To gintClass
            ' Colour 0 means unassigned, so a grade match whose table colour is 0 is also coloured
            ' in this pass.
            If Class_Renamed(i).lngColor = 0 Then
                If Left(Class_Renamed(i).strName, 1) <> k Then
                    k = Left(Class_Renamed(i).strName, 1)
                    j = j + 1
                    ' Example: uncoloured names 1A, 1B and 2A get table entries 1, 1 and 2. After
                    ' the 32nd change j wraps back to 1, so colours repeat.
                    If j > 32 Then
                        j = 1
                    End If
                End If
                Class_Renamed(i).lngColor = glngColorTBL(j)

            End If
        Next i
    End Sub

    ''' <summary>
    ''' Applies the same two-pass colouring to rooms: a grade colour from strZoku1, otherwise a
    ''' table colour for each run of names with the same first character.
    ''' </summary>
    Friend Sub subColRset()
        Dim i As Integer, j As Integer, k As String
        For i = 1 To gintRoom
            Room(i).lngColor = 0
            If Trim(Room(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Room(i).strZoku1) = gstrNEN(j) Then
                        Room(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If
        Next i

        k = ""
        j = 0
        For i = 1 To gintRoom
            If Room(i).lngColor = 0 Then
                If Left(Room(i).strName, 1) <> k Then
                    k = Left(Room(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If
                Room(i).lngColor = glngColorTBL(j)

            End If
        Next i
    End Sub


    ''' <summary>
    ''' Colours lessons by their strZoku2 group. gstrColor(1..j) records each distinct trimmed group
    ''' in order of first appearance, and the group in slot k gets glngColorTBL(k). Lessons without
    ''' a group then get colours by the first character of their name, continuing from the last
    ''' group index.
    ''' </summary>
    Friend Sub subColLset()
        Dim i As Integer, j As Integer, k As Integer, strK As String
        j = 0
        ' The group list is cleared first, so groups left by an earlier call, including
        ' subColTset, which also fills gstrColor, are never matched.
        For i = 0 To 32
            gstrColor(i) = ""
        Next i
        For i = 1 To gintLesson
            Lesson(i).lngColor = 0
            If Trim(Lesson(i).strZoku2) <> "" Then
                ' Slot 0 stays empty, and a trimmed non-empty group can never equal it, so real
                ' matches start at slot 1.
                For k = 0 To j
                    If Trim(Lesson(i).strZoku2) = gstrColor(k) Then
                        Lesson(i).lngColor = glngColorTBL(k)
                        Exit For
                    End If
                Next k
                If Lesson(i).lngColor = 0 Then
                    ' j stops at 32, so from the 33rd distinct group on, each new group overwrites
                    ' slot 32 and they all share the last table colour.
                    If j < 32 Then
                        j = j + 1
                    End If
                    gstrColor(j) = Trim(Lesson(i).strZoku2)
                    Lesson(i).lngColor = glngColorTBL(j)
                End If
            End If
        Next i

        ' strK starts empty, so the first ungrouped lesson always advances j. For example, after
        ' two groups it gets table entry 3.
        strK = ""
        For i = 1 To gintLesson
            If Lesson(i).lngColor = 0 Then
                If Left(Lesson(i).strName, 1) <> strK Then
                    strK = Left(Lesson(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If
                Lesson(i).lngColor = glngColorTBL(j)

            End If
        Next i
    End Sub

    ''' <summary>
    ''' Uses the same group-then-name colouring as subColLset, applied to teachers, and rebuilds
    ''' gstrColor from scratch.
    ''' </summary>
    Friend Sub subColTset()
        Dim i As Integer, j As Integer, k As Integer, strK As String
        j = 0
        For i = 0 To 32
            gstrColor(i) = ""
        Next i
        For i = 1 To gintTeach
            Teach(i).lngColor = 0
            If Trim(Teach(i).strZoku2) <> "" Then
                For k = 0 To j
                    If Trim(Teach(i).strZoku2) = gstrColor(k) Then
                        Teach(i).lngColor = glngColorTBL(k)
                        Exit For
                    End If
                Next k
                If Teach(i).lngColor = 0 Then
                    If j < 32 Then
                        j = j + 1
                    End If
                    gstrColor(j) = Trim(Teach(i).strZoku2)
                    Teach(i).lngColor = glngColorTBL(j)
                End If
            End If
        Next i

        strK = ""
        For i = 1 To gintTeach
            If Teach(i).lngColor = 0 Then
                If Left(Teach(i).strName, 1) <> strK Then
                    strK = Left(Teach(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If
                Teach(i).lngColor = glngColorTBL(j)

            End If
        Next i
    End Sub


    ''' <summary>
    ''' Runs the class colouring of subColCset and then the room colouring of subColRset in one
    ''' call. Each pass restarts its own counter at 0.
    ''' </summary>
    Friend Sub subColCRset()
        Dim i As Integer, j As Integer, k As String
        For i = 1 To gintClass
            Class_Renamed(i).lngColor = 0
            If Trim(Class_Renamed(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Class_Renamed(i).strZoku1) = gstrNEN(j) Then
                        Class_Renamed(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If
        Next i

        k = ""
        j = 0
        For i = 1 To gintClass
            If Class_Renamed(i).lngColor = 0 Then
                If Left(Class_Renamed(i).strName, 1) <> k Then
                    k = Left(Class_Renamed(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If
                Class_Renamed(i).lngColor = glngColorTBL(j)

            End If
        Next i


        For i = 1 To gintRoom
            Room(i).lngColor = 0
            If Trim(Room(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Room(i).strZoku1) = gstrNEN(j) Then
                        Room(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If
        Next i

        k = ""
        j = 0
        For i = 1 To gintRoom
            If Room(i).lngColor = 0 Then
                If Left(Room(i).strName, 1) <> k Then
                    k = Left(Room(i).strName, 1)
                    j = j + 1
                    If j > 32 Then
                        j = 1
                    End If
                End If
                Room(i).lngColor = glngColorTBL(j)

            End If
        Next i
    End Sub

    ''' <summary>
    ''' Appends iNen times iCls classes, grade by grade, each named from the grade part, strH and
    ''' the class part. When replaceRoom is True, each class also gets a new room with the same
    ''' names and attributes, and the class's intRoom points to that room. Each array grows by one
    ''' slot for each record.
    ''' </summary>
    Public Sub subMakeClassRoom(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional replaceRoom As Boolean = True)

        ' With Resume Next, any failing statement, such as an index past the end of a name table,
        ' is skipped and the loops carry on.
        On Error Resume Next

        ' When no classes exist yet, InClass2020 is reset to two elements and slot 0 of the class
        ' list gets empty names.
        If gintClass = 0 Then

            ReDim InClass2020(1)
            Call InitTbINand2(InClass2020)

            Class_Renamed(0).strName = ""
            Class_Renamed(0).strName1 = ""
            Class_Renamed(0).strName2 = ""

        End If

        ' The room tables are reset only when rooms will be generated and none exist yet.
        If replaceRoom Then
            If gintRoom = 0 Then
                ReDim Room(1)
                Call InitTbClass(Room)

                ReDim InRoom2020(1)
                Call InitTbINand2(InRoom2020)

                Room(0).strName = ""
                Room(0).strName1 = ""
                Room(0).strName2 = ""
            End If
        End If

        ReDim Preserve Class_Renamed(gintClass)

        Call InitTbClass(Class_Renamed)

        Dim i As Integer, j As Integer
        Dim strN As String, strC As String
        For i = 1 To iNen
            strN = ""
            ' istrN selects the grade part: 1 uses gstrNumNM, 2 uses gstrNumGN, and 3 uses both in
            ' that order.
            If istrN = 1 Or istrN = 3 Then
                strN = strN & gstrNumNM(i)
            End If
            If istrN = 2 Or istrN = 3 Then
                strN = strN & gstrNumGN(i)
            End If
            For j = 1 To iCls
                strC = ""
                ' istrC works as bit flags: 1 adds gstrNumNM, 2 adds gstrNumGN and 4 adds
                ' gstrNumAB. For example, 5 gives the NM form followed by the AB form.
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strC = strC & gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strC = strC & gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strC = strC & gstrNumAB(j)
                End If

                ' InClass2020 is grown and initialised together with Class_Renamed, so both stay
                ' indexed by the same class number.
                gintClass = gintClass + 1
                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()
                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()

                Class_Renamed(gintClass).intNum = gintClass
                Class_Renamed(gintClass).strName = strN & strH & strC
                If Narrowornot Then
                    ' Narrowornot converts only strName. strName1 is always the narrow form of it,
                    ' and strName2 leaves out strH.
                    Class_Renamed(gintClass).strName = StrConv(strN & strH & strC, VbStrConv.Narrow)
                End If

                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow)
                Class_Renamed(gintClass).strName2 = StrConv(strN & strC, VbStrConv.Narrow)
                ' The class points to the room with the same number, or to the room generated
                ' beside it below.
                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1
                ' Every grade past GintNEN_MAX gets the attribute gstrNEN(16), which the colour
                ' routines then match like any other grade name.
                If i <= GintNEN_MAX Then
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(i)
                Else
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(16)
                End If
                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""
                Class_Renamed(gintClass).strsCHOOL = gstrGakkoFLG
                ' Clone gives each class its own copy of the default option grid, so later edits
                ' to one class leave gintKihon and the other classes unchanged.
                Class_Renamed(gintClass).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))


                If replaceRoom Then
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strN & strH & strC
                    If Narrowornot Then
                        Room(gintRoom).strName = StrConv(strN & strH & strC, VbStrConv.Narrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow)
                    Room(gintRoom).strName2 = StrConv(strN & strC, VbStrConv.Narrow)
                    Room(gintRoom).intRoom = gintRoom
                    ' This replaces the intRoom set above, and the two differ whenever the class
                    ' and room counts were not equal before this call.
                    Class_Renamed(gintClass).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1
                    If i <= GintNEN_MAX Then
                        Room(gintRoom).strZoku1 = gstrNEN(i)
                    Else
                        Room(gintRoom).strZoku1 = gstrNEN(16)
                    End If
                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""
                    Room(gintRoom).strsCHOOL = gstrGakkoFLG
                    Room(gintRoom).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                End If


            Next j
        Next i

        On Error GoTo 0

    End Sub

End Module
