' Creates class records, with matching room records when asked, computes per-lesson sequence
' numbers, and checks, recounts or clears the day and hour placements of single lessons (JUGYO)
' and grouped lessons (Sentaku). All state lives in shared module arrays whose last used index is
' held in a counter (gintClass, gintRoom, gintJyugyo, gintSJyugyo, Sentaku(j).intCRLTMAX).
' subMakeClassRoomTK grows those arrays in step, so a class and the room made for it share an
' index. sJSoutALL checks each lesson's class, room, subject and teacher references and logs
' Japanese messages to fmLOG. For lessons that pass, it re-applies fixed slots through
' sJSetKakutei or sJSetKakutei2 and rebuilds gintKOMA and gintNOKORI. sJSoutAllZ instead wipes
' every placement and leaves those counters at zero.
Option Strict Off
Option Explicit On

Partial Module MainAndSub
    ''' <summary>
    ''' Appends 6 × iCls classes: three groups of iCls for the first tier, then three more for the
    ''' second tier. When replaceRoom is True it also appends one room per class. Under On Error
    ''' Resume Next, any statement that fails is skipped and the loop goes on. For example, an index
    ''' beyond the bounds of a gstrNum array leaves that part out of the name rather than stopping.
    ''' </summary>
    Public Sub subMakeClassRoomTK(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional ByVal replaceRoom As Boolean = True)
        On Error Resume Next

        ' The class grids are reset only when no classes exist yet, so the grids of existing
        ' classes are kept and the loop grows the array after them.
        If gintClass = 0 Then ReDim InClass2020(1) : InitTbINand2(InClass2020)
        ' Rooms are reset only when replaceRoom is set and no room exists yet. Otherwise new rooms
        ' are appended after the existing ones.
        If replaceRoom = True Then
            If gintRoom = 0 Then
                ReDim Room(1) : InitTbClass(Room)
                ReDim InRoom2020(1) : InitTbINand2(InRoom2020)
            End If
        End If

        ReDim Preserve Class_Renamed(gintClass)
        InitTbClass(Class_Renamed)
        Dim i As Integer
        Dim ia As Integer
        Dim s As String
        Dim s2 As String
        ' The group prefix s depends on istrN: 1 gives "M" plus gstrNumNM(i), 2 gives "M" plus
        ' gstrNumGN(i), 3 gives gstrNumNM(i) alone, and any other value leaves it empty.
        For i = 1 To 3
            s = ""
            If istrN = 1 Then s = "M" & gstrNumNM(i)
            If istrN = 2 Then s = "M" & gstrNumGN(i)
            If istrN = 3 Then s = gstrNumNM(i)
            With mdi2020.Instance
                For ia = 1 To iCls
                    s2 = ""
                    ' istrC acts as a bit set: 1 adds gstrNumNM, 2 adds gstrNumGN and 4 adds
                    ' gstrNumAB, always joined in that order. For example, istrC = 5 with ia = 2
                    ' gives gstrNumNM(2) & gstrNumAB(2), and 0 gives an empty suffix.
                    If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                        s2 = s2 & gstrNumNM(ia)
                    End If
                    If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                        s2 = s2 & gstrNumGN(ia)
                    End If
                    If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                        s2 = s2 & gstrNumAB(ia)
                    End If

                    ' InClass2020 and Class_Renamed are grown together to the same bound, so index
                    ' gintClass refers to the same class in both. Initialize is called because
                    ' ReDim Preserve leaves the new element at its default value.
                    gintClass = gintClass + 1
                    ReDim Preserve InClass2020(gintClass)
                    InClass2020(gintClass).Initialize()

                    ReDim Preserve Class_Renamed(gintClass)
                    Class_Renamed(gintClass).Initialize()

                    Class_Renamed(gintClass).intNum = gintClass
                    ' The full name is prefix, then strH, then suffix. strName1 is always the
                    ' narrowed form of that name, and strName2 is the narrowed name without strH.
                    Class_Renamed(gintClass).strName = s & strH & s2
                    If Narrowornot = True Then
                        Class_Renamed(gintClass).strName = StrConv(s & strH & s2, VbStrConv.Narrow, 0)
                    End If
                    Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow, 0)
                    Class_Renamed(gintClass).strName2 = StrConv(s & s2, VbStrConv.Narrow, 0)
                    ' The class points at the room with its own class number, or at the room
                    ' created beside it below.
                    Class_Renamed(gintClass).intRoom = gintClass
                    Class_Renamed(gintClass).intLEN = 1
                    ' The first tier takes strZoku1 from gstrNEN(7) to gstrNEN(9) as i runs 1 to
                    ' 3. The second loop uses gstrNEN(10) to gstrNEN(12).
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(6 + i)
                    Class_Renamed(gintClass).strZoku2 = ""
                    Class_Renamed(gintClass).strZoku3 = ""
                    Class_Renamed(gintClass).strsCHOOL = "　中　　　　"

                    ' Clone copies the Integer grid, so later edits to one class's iNM do not
                    ' change gintKihon or any other class.
                    Class_Renamed(gintClass).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))

                    If replaceRoom = True Then
                        gintRoom = gintRoom + 1
                        ReDim Preserve Room(gintRoom)
                        Room(gintRoom).Initialize()

                        ReDim Preserve InRoom2020(gintRoom)
                        InRoom2020(gintRoom).Initialize()

                        Room(gintRoom).intNum = gintRoom
                        Room(gintRoom).strName = s & strH & s2
                        If Narrowornot = True Then
                            Room(gintRoom).strName = StrConv(s & strH & s2, VbStrConv.Narrow, 0)
                        End If
                        Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow, 0)
                        Room(gintRoom).strName2 = StrConv(s & s2, VbStrConv.Narrow, 0)
                        Room(gintRoom).intRoom = gintRoom
                        ' The room just added takes the next room index. This can differ from
                        ' gintClass when rooms already existed, so the class link is overwritten
                        ' here.
                        Class_Renamed(gintClass).intRoom = gintRoom
                        Room(gintRoom).intLEN = 1
                        Room(gintRoom).strZoku1 = gstrNEN(6 + i)
                        Room(gintRoom).strZoku2 = ""
                        Room(gintRoom).strZoku3 = ""
                        Room(gintRoom).strsCHOOL = "　中　　　　"

                        Room(gintRoom).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                    End If
                Next
            End With
        Next i

        ' The second tier repeats the first loop with different naming. istrN = 1 gives
        ' gstrNumNM(i), 2 or 3 gives gstrNumGN(i), and no "M" prefix is added. It also uses the
        ' second-tier school string.
        For i = 1 To 3
            s = ""
            If istrN = 1 Then s = gstrNumNM(i)
            If istrN = 2 Or istrN = 3 Then s = gstrNumGN(i)
            With mdi2020.Instance
                For ia = 1 To iCls
                    s2 = ""
                    If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                        s2 = s2 & gstrNumNM(ia)
                    End If
                    If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                        s2 = s2 & gstrNumGN(ia)
                    End If
                    If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                        s2 = s2 & gstrNumAB(ia)
                    End If

                    gintClass = gintClass + 1
                    ReDim Preserve InClass2020(gintClass)
                    InClass2020(gintClass).Initialize()

                    ReDim Preserve Class_Renamed(gintClass)
                    Class_Renamed(gintClass).Initialize()

                    Class_Renamed(gintClass).intNum = gintClass
                    Class_Renamed(gintClass).strName = s & strH & s2
                    If Narrowornot = True Then
                        Class_Renamed(gintClass).strName = StrConv(s & strH & s2, VbStrConv.Narrow, 0)
                    End If
                    Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow, 0)
                    Class_Renamed(gintClass).strName2 = StrConv(s & s2, VbStrConv.Narrow, 0)
                    Class_Renamed(gintClass).intRoom = gintClass
                    Class_Renamed(gintClass).intLEN = 1
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(9 + i)
                    Class_Renamed(gintClass).strZoku2 = ""
                    Class_Renamed(gintClass).strZoku3 = ""
                    Class_Renamed(gintClass).strsCHOOL = "　　高　　　"

                    Class_Renamed(gintClass).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))

                    If replaceRoom = True Then
                        gintRoom = gintRoom + 1
                        ReDim Preserve Room(gintRoom)
                        Room(gintRoom).Initialize()

                        ReDim Preserve InRoom2020(gintRoom)
                        InRoom2020(gintRoom).Initialize()

                        Room(gintRoom).intNum = gintRoom
                        Room(gintRoom).strName = s & strH & s2
                        If Narrowornot = True Then
                            Room(gintRoom).strName = StrConv(s & strH & s2, VbStrConv.Narrow, 0)
                        End If
                        Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow, 0)
                        Room(gintRoom).strName2 = StrConv(s & s2, VbStrConv.Narrow, 0)
                        Room(gintRoom).intRoom = gintRoom
                        Class_Renamed(gintClass).intRoom = gintRoom
                        Room(gintRoom).intLEN = 1
                        Room(gintRoom).strZoku1 = gstrNEN(9 + i)
                        Room(gintRoom).strZoku2 = ""
                        Room(gintRoom).strZoku3 = ""
                        Room(gintRoom).strsCHOOL = "　　高　　　"

                        Room(gintRoom).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                    End If
                Next
            End With
        Next i


        ' Turns the Resume Next handling off again.
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Selects the whole text only when there is some, then gives the box focus in every case.
    ''' </summary>
    Public Sub Text_Sel(ByRef TextA As REMOVEcrlfTextBox)
        If TextA.Text <> "" Then
            TextA.SelectionStart = 0
            TextA.SelectionLength = Len(TextA.Text)
        End If
        TextA.Focus()
    End Sub

    ''' <summary>
    ''' Numbers the entries of each subject 1, 2, 3 and so on in intSQ. Within a subject, JUGYO
    ''' entries come first in index order, then Sentaku entries group by group. For example, if
    ''' subject 2 appears in JUGYO(3), JUGYO(5) and Sentaku(1).CRLT(2), they get intSQ 1, 2 and 3.
    ''' </summary>
    Public Sub sLessonSQSet()

        If gintLesson <= 0 Then Exit Sub

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ia As Integer
        For k = 1 To gintLesson
            ia = 0
            ' Unlike the checks in sJSoutALL, this loop and the Sentaku loop below start at index
            ' 0. Entries whose intL is outside 1 to gintLesson keep their old intSQ.
            For i = 0 To gintJyugyo
                If JUGYO(i).CRLT(0).intL = k Then
                    ia = ia + 1
                    JUGYO(i).CRLT(0).intSQ = ia
                End If
            Next i
            For j = 0 To gintSJyugyo
                For i = 1 To Sentaku(j).intCRLTMAX
                    If Sentaku(j).CRLT(i).intL = k Then
                        ia = ia + 1
                        Sentaku(j).CRLT(i).intSQ = ia
                    End If
                Next i
            Next j
        Next k

    End Sub

''' <summary>
''' Rebuilds the error counts and slot counters from scratch. Each pass over JUGYO and Sentaku
''' either logs missing references or re-applies the fixed slots and counts the rest. Its messages
''' are appended to fmLOG's Text1 and are not cleared here.
''' </summary>
Public Sub sJSoutALL()

    Dim ialt As Integer
    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim s As String
    Dim s1 As String

    '未登録のクラス、教室、科目、先生があれば教える
    errJUGYO = 0
    errSJUGYO = 0
    ' gintKOMA counts slots in use and gintNOKORI counts slots still to be placed, both recomputed
    ' in full below.
    gintKOMA = 0
    gintNOKORI = 0

    If gintJyugyo > 0 Then
        For i = 1 To gintJyugyo
            ' A missing room is ignored when gSPFlg2 is nonzero, and a missing teacher when gSPFlg
            ' is nonzero. Class and subject must always be set.
            If JUGYO(i).CRLT(0).intC = 0 Or
               (JUGYO(i).CRLT(0).intR = 0 And gSPFlg2 = 0) Or
               JUGYO(i).CRLT(0).intL = 0 Or
              (JUGYO(i).CRLT(0).intT = 0 And gSPFlg = 0) Then
                errJUGYO = errJUGYO + 1
                s = ""
                s1 = ""
                ' s1 records whether a missing field name has been written yet, so later names get
                ' a "、" separator. s gathers the names of the fields that are set, joined with
                ' "：".
                If JUGYO(i).CRLT(0).intC = 0 Then
                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                    s1 = "A"
                Else
                    s = "クラス=" & Trim(Class_Renamed(JUGYO(i).CRLT(0).intC).strName)
                End If
                If JUGYO(i).CRLT(0).intR = 0 Then
                    If s1 = "" Then
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                        s1 = "A"
                    Else
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                    End If
                Else
                    If s = "" Then
                        s = s & "教室=" & Trim(Room(JUGYO(i).CRLT(0).intR).strName)
                    Else
                        s = s & "：教室=" & Trim(Room(JUGYO(i).CRLT(0).intR).strName)
                    End If
                End If
                If JUGYO(i).CRLT(0).intL = 0 Then
                    If s1 = "" Then
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                        s1 = "A"
                    Else
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                    End If
                Else
                    If s = "" Then
                        s = s & "科目=" & Trim(Lesson(JUGYO(i).CRLT(0).intL).strName)
                    Else
                        s = s & "：科目=" & Trim(Lesson(JUGYO(i).CRLT(0).intL).strName)
                    End If
                End If
                If JUGYO(i).CRLT(0).intT = 0 Then
                    If s1 = "" Then
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                        s1 = "A"
                    Else
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                    End If
                Else
                    If s = "" Then
                        s = s & "先生=" & Trim(Teach(JUGYO(i).CRLT(0).intT).strName)
                    Else
                        s = s & "：先生=" & Trim(Teach(JUGYO(i).CRLT(0).intT).strName)
                    End If
                End If
                ' For example, with class and teacher missing on row 4, the log gets
                ' "クラス、先生が未設定(空白)の授業があります（4行目： 教室=…：科目=…）". The message lists every zero field,
                ' even one whose check was waived by a flag.
                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の授業があります（" & CStr(i) & "行目： " & s & "）" & vbCrLf

                ' An incomplete lesson gets a fresh copy of the default grid, and all its slots
                ' are unplaced: day and hour become 0 and intHOPT becomes 10. It adds nothing to
                ' gintKOMA or gintNOKORI.
                If JUGYO(i).numMAX = 0 Then
                    JUGYO(i).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                Else
                    JUGYO(i).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                    For k = 1 To JUGYO(i).numMAX
                        JUGYO(i).intDnum(k) = 0
                        JUGYO(i).intHnum(k) = 0
                        JUGYO(i).intNKJH(k).intHOPT = 10
                    Next k

                End If

            Else
                If JUGYO(i).numMAX = 0 Then
                Else
                    ' ialt holds the intJnum of the previous slot. sJSetKakutei is therefore
                    ' called once for a run of consecutive fixed slots with the same intJnum. For
                    ' example, intJnum values 1, 1, 2 all with intHOPT 20 call it for j = 1 and j
                    ' = 3, yet gintKOMA rises by 3. Because ialt starts at 0, a first slot with
                    ' intJnum 0 gets no call.
                    ialt = 0
                    For j = 1 To JUGYO(i).numMAX
                        If JUGYO(i).intNKJH(j).intHOPT >= 20 Then
                            If ialt <> JUGYO(i).intNKJH(j).intJnum Then
                                Call sJSetKakutei(i, j, 0, JUGYO(i).intDnum(j), JUGYO(i).intHnum(j))
                            End If
                            ialt = JUGYO(i).intNKJH(j).intJnum
                            gintKOMA = gintKOMA + 1
                        Else
                            ' A slot with intHOPT below 20 loses its day and hour. It adds to
                            ' gintKOMA and gintNOKORI only where intKnum equals intJnum, so a run
                            ' sharing one intJnum is counted once.
                            JUGYO(i).intDnum(j) = 0
                            JUGYO(i).intHnum(j) = 0
                            ialt = JUGYO(i).intNKJH(j).intJnum
                            If JUGYO(i).intNKJH(j).intKnum = JUGYO(i).intNKJH(j).intJnum Then
                                gintKOMA = gintKOMA + 1
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If
                    Next j
                End If
                ' Warns when a lesson has more slots than there are days while gintONAJI is set,
                ' unless intSpecialP is 1. The warning is also skipped when the subject has
                ' int2PDay set and AvailableDays exists, provided the count stays under two per
                ' day. For example, with gintDay 5 such a lesson with 7 slots passes, but one with
                ' 10 is warned about.
                If JUGYO(i).numMAX > gintDay And gintONAJI > 0 And JUGYO(i).intSpecialP <> 1 Then
                    If JUGYO(i).CRLT(0).intL > 0 AndAlso Lesson(JUGYO(i).CRLT(0).intL).int2PDay > 0 AndAlso JUGYO(i).AvailableDays IsNot Nothing AndAlso JUGYO(i).numMAX < gintDay * 2 Then
                        'nothing
                    Else
                        ' This branch is reached only after all four references passed the check
                        ' above, so none of the lookups here is index 0 unless a flag waived the
                        ' room or teacher check.
                        s1 = "クラス=" & Trim(Class_Renamed(JUGYO(i).CRLT(0).intC).strName)
                        s1 = s1 & "：教室=" & Trim(Room(JUGYO(i).CRLT(0).intR).strName)
                        s1 = s1 & "：科目=" & Trim(Lesson(JUGYO(i).CRLT(0).intL).strName)
                        s1 = s1 & "：先生=" & Trim(Teach(JUGYO(i).CRLT(0).intT).strName)
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業時数が多いため、配置できない授業があります。配置するためにはオプションを変更してください（" & CStr(i) & "行目： " & s1 & "）" & vbCrLf
                    End If
                End If
            End If
        Next i
    End If
    ' For grouped lessons, every CRLT entry must have all four references, with no flag
    ' exceptions.
    If gintSJyugyo > 0 Then
        For j = 1 To gintSJyugyo
            ialt = 0
            If Sentaku(j).intCRLTMAX > 0 Then
                For i = 1 To Sentaku(j).intCRLTMAX
                    If Sentaku(j).CRLT(i).intC = 0 Or Sentaku(j).CRLT(i).intR = 0 Or Sentaku(j).CRLT(i).intL = 0 Or Sentaku(j).CRLT(i).intT = 0 Then
                        errSJUGYO = errSJUGYO + 1
                        ' errSJUGYO counts each incomplete entry, but ialt = 1 after the first
                        ' one, so only one message is logged per group.
                        If ialt = 0 Then
                            s = ""
                            s1 = ""
                            If Sentaku(j).CRLT(i).intC = 0 Then
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                                s1 = "B"
                            Else
                                s = "クラス=" & Trim(Class_Renamed(Sentaku(j).CRLT(i).intC).strName)
                            End If
                            If Sentaku(j).CRLT(i).intR = 0 Then
                                If s1 = "" Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                                    s1 = "B"
                                Else
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                                End If
                            Else
                                If s = "" Then
                                    s = s & "教室=" & Trim(Room(Sentaku(j).CRLT(i).intR).strName)
                                Else
                                    s = s & "：教室=" & Trim(Room(Sentaku(j).CRLT(i).intR).strName)
                                End If
                            End If
                            If Sentaku(j).CRLT(i).intL = 0 Then
                                If s1 = "" Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                                    s1 = "B"
                                Else
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                                End If
                            Else
                                If s = "" Then
                                    s = s & "科目=" & Trim(Lesson(Sentaku(j).CRLT(i).intL).strName)
                                Else
                                    s = s & "：科目=" & Trim(Lesson(Sentaku(j).CRLT(i).intL).strName)
                                End If
                            End If
                            If Sentaku(j).CRLT(i).intT = 0 Then
                                If s1 = "" Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                                    s1 = "B"
                                Else
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                                End If
                            Else
                                If s = "" Then
                                    s = s & "先生=" & Trim(Teach(Sentaku(j).CRLT(i).intT).strName)
                                Else
                                    s = s & "：先生=" & Trim(Teach(Sentaku(j).CRLT(i).intT).strName)
                                End If
                            End If
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の選択合同展開ＴＴ授業があります（" & Trim(Sentaku(j).strName) & "： " & s & "）" & vbCrLf
                        End If
                        ialt = 1
                    End If
                Next i

                ' Slots of a group are re-applied or cleared only when none of its entries is
                ' incomplete. An incomplete group keeps its slots and adds nothing to the
                ' counters.
                If ialt = 0 Then
                    If Sentaku(j).numMAX = 0 Then
                    Else
                        ialt = 0
                        For i = 1 To Sentaku(j).numMAX
                            ' Grouped lessons treat intHOPT of 40 or more as fixed, where single
                            ' lessons use 20. Apart from that, the run, call and counting rules
                            ' match the JUGYO loop above.
                            If Sentaku(j).intNKJH(i).intHOPT >= 40 Then
                                If ialt <> Sentaku(j).intNKJH(i).intJnum Then
                                    '選択手動設定時(初期化含)
                                    Call sJSetKakutei2(j, i, 0, Sentaku(j).intDnum(i), Sentaku(j).intHnum(i))
                                End If
                                ialt = Sentaku(j).intNKJH(i).intJnum
                                gintKOMA = gintKOMA + 1
                            Else
                                Sentaku(j).intDnum(i) = 0
                                Sentaku(j).intHnum(i) = 0
                                ialt = Sentaku(j).intNKJH(i).intJnum
                                If Sentaku(j).intNKJH(i).intKnum = Sentaku(j).intNKJH(i).intJnum Then
                                    gintKOMA = gintKOMA + 1
                                    gintNOKORI = gintNOKORI + 1
                                End If
                            End If
                        Next i
                    End If
                End If
            End If
        Next j
    End If
End Sub

''' <summary>
''' Removes every placement. It leaves errJUGYO, errSJUGYO, gintKOMA and gintNOKORI at zero without
''' recounting, so sJSoutALL has to run again to rebuild them.
''' </summary>
Public Sub sJSoutAllZ()

    Dim ialt As Integer
    Dim i As Integer
    Dim j As Integer

    errJUGYO = 0
    errSJUGYO = 0
    gintKOMA = 0
    gintNOKORI = 0

    If gintJyugyo > 0 Then
        For i = 1 To gintJyugyo
            ' Slots are zeroed before numMAX is reset, because the loop bound is numMAX itself.
            If JUGYO(i).numMAX = 0 Then
            Else
                ialt = 0
                For j = 1 To JUGYO(i).numMAX
                    JUGYO(i).intDnum(j) = 0
                    JUGYO(i).intHnum(j) = 0
                    JUGYO(i).intNKJH(j).intHOPT = 0
                Next j
                JUGYO(i).numMAX = 0
            End If
        Next i
    End If
    '------add 選択合同展開ＴＴ授業手動初期化処理 2019.07.02 -----> START
    If gintSJyugyo > 0 Then
        For j = 1 To gintSJyugyo
            ialt = 0
            ' Slot data of a group is cleared only when it has at least one CRLT entry. Even so,
            ' numMAX drops to 0 for every group, which hides any slots left in the arrays of
            ' groups without entries.
            If Sentaku(j).intCRLTMAX > 0 Then
                ialt = 0
                For i = 1 To Sentaku(j).numMAX
                    Sentaku(j).intDnum(i) = 0
                    Sentaku(j).intHnum(i) = 0
                    Sentaku(j).intNKJH(i).intHOPT = 0
                Next i
            End If
            Sentaku(j).numMAX = 0
        Next j
    End If

    '------add 選択合同展開ＴＴ授業手動初期化処理 2019.07.02 -----> END

End Sub

End Module
