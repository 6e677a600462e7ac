' Renumbers three record lists (JUGYO, Sentaku, Lesson) so that each record's intNum becomes its
' list position 1..n, then rewrites the stored references to the old numbers. Each pass builds the
' shared TranTBL array, which is indexed by old number and holds the new one. It applies that
' array to the per-day, per-hour entries of the class, room, lesson and teacher grids, or to the
' option tables, and then erases it. During a pass gintDAME is held at 1 and restored at the end,
' and sJSSETALL(True) is then called twice. VerifyOPTs_Lessons zeroes option references above the
' lesson count, and fsMTrim strips spaces from a string.
Partial Module MainAndSub

    ''' <summary>
    ''' Renumbers JUGYO records to 1..gintJyugyo in list order. It then maps the intNum of each grid
    ''' entry whose intHOPT is below 29 through TranTBL, and packs each grid cell so the surviving
    ''' entries sit at positions 1 upward. An entry whose old number matches no JUGYO record ends
    ''' with intNum 0 and is dropped by the packing.
    ''' </summary>
    Public Sub ReNumJyugyo()
        Dim i, j, m, k As Integer
        Dim wkAry(20) As Integer
        Dim intDAME As Integer
        Dim intMAX As Integer
        Dim intCNT As Integer

        ' The saved value is put back only at the end of the method, so gintDAME stays 1 for the
        ' whole remap and these two steps must stay paired.
        intDAME = gintDAME
        gintDAME = 1
        ' sItteJ(0) runs while JUGYO still carries its old numbers, and it is skipped when BackFLG
        ' is not 0.
        If BackFLG = 0 Then
            Call sItteJ(0)
        End If
        ' Indices of TranTBL are old numbers and values are new ones. Slots that no record claims
        ' stay 0, which is how unknown numbers become 0 below.
        ReDim TranTBL(gintJyugyo + 1)
        intMAX = gintJyugyo + 1
        ' Example: gintJyugyo = 2 with JUGYO(1).intNum = 4 and JUGYO(2).intNum = 2. TranTBL starts
        ' as 0..3 with intMAX = 3. Record 1 has 4 > 3, so intMAX becomes 4, the table grows to
        ' 0..5 and TranTBL(4) = 1. Record 2 sets TranTBL(2) = 2. Old 3 then maps to 0, and old 6,
        ' which lies beyond the table, is set to 0 by the range check.
        For i = 1 To gintJyugyo
            If JUGYO(i).intNum > intMAX Then
                intMAX = JUGYO(i).intNum
                ' ReDim Preserve keeps the entries already written while making room for the
                ' larger old number.
                ReDim Preserve TranTBL(intMAX + 1)
            End If
            ' TranTBL must be written from the old intNum before that field is overwritten with
            ' the position on the next line.
            TranTBL(JUGYO(i).intNum) = i
            JUGYO(i).intNum = i
        Next i
        ' For each day and hour, the same remap-and-pack step runs over the class, room, lesson
        ' and teacher grids, in that order.
        For m = 1 To gintDay
            For j = 1 To gintHour
                For i = 1 To gintClass
                    ' wkAry(0) counts survivors and wkAry(1..10) hold their positions in the cell.
                    ' The array is cleared so nothing carries over from the previous cell.
                    Array.Clear(wkAry, 0, wkAry.Length)
                    ' IntNumZero serves as the number of entries in the cell, and a cell where it
                    ' is 0 is left untouched.
                    If InClass2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InClass2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            ' Only entries with intHOPT below 29 are remapped here. Entries with
                            ' intHOPT above 29 are remapped by ReNumSentaku, and
                            ' intHOPT equal to 29 is left alone by both.
                            If InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT < 29 Then
                                ' A number inside TranTBL is mapped. A larger number is set to 0
                                ' and is then removed by the packing.
                                If InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum <= UBound(TranTBL) Then
                                    InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                                Else
                                    InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = 0
                                End If
                            End If
                            ' Survivors are judged after mapping, so entries just set to 0 and
                            ' entries already 0 are both dropped. Entries with intHOPT of 29 or
                            ' above keep their number and survive if it is positive.
                            If InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                ' A True comparison is -1 in Visual Basic, so subtracting it adds
                                ' 1 while the count is below 10. At 10 the count stops, and each
                                ' later survivor overwrites the position stored in wkAry(10).
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        ' Packing copies survivor wkAry(k) down to slot k. Positions are recorded
                        ' in rising order, so wkAry(k) is never below k and no slot is overwritten
                        ' before it is read. Example: mapped numbers 3, 0, 5, 2 in slots 1..4 give
                        ' a count of 3 with positions 1, 3, 4, and slots 1..3 become 3, 5, 2.
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                ' All four fields move together, so an entry's intKnum, intJnum
                                ' and intHOPT stay with its intNum.
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
                ' Rooms go through the same steps as the class grid, applied to InRoom2020.
                For i = 1 To gintRoom
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InRoom2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InRoom2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            If InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT < 29 Then
                                If InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum <= UBound(TranTBL) Then
                                    InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                                Else
                                    InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = 0
                                End If
                            End If
                            If InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
                ' Lessons go through the same steps, applied to InLesson2020.
                For i = 1 To gintLesson
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InLesson2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InLesson2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            If InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT < 29 Then
                                If InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum <= UBound(TranTBL) Then
                                    InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                                Else
                                    InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = 0
                                End If
                            End If
                            If InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
                ' Teachers go through the same steps, applied to InTeach2020.
                For i = 1 To gintTeach
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InTeach2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InTeach2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            If InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT < 29 Then
                                If InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum <= UBound(TranTBL) Then
                                    InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                                Else
                                    InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = 0
                                End If
                            End If
                            If InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
            Next j
        Next m
        ' TranTBL is shared module state, so it is erased once the grids are done. gintDAME gets
        ' back the caller's value before sJSSETALL runs.
        Erase TranTBL
        gintDAME = intDAME
        ' Each renumbering in this module ends with these two sJSSETALL(True) calls, made after
        ' gintDAME has been restored.
        Call sJSSETALL(True)
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' Same pass as ReNumJyugyo, but for Sentaku and for grid entries with intHOPT above
    ''' 29. The table is built from the count passed in BintSjyugyo.
    ''' </summary>
    Public Sub ReNumSentaku(ByRef BintSjyugyo As Integer)
        ' BintSjyugyo is taken ByRef but only read, so the Sentaku count comes from the caller
        ' rather than from gintSJyugyo.
        Dim i, j, m, k As Integer
        Dim wkAry(20) As Integer
        Dim intDAME As Integer
        Dim intMAX As Integer
        Dim intCNT As Integer

        ' As in ReNumJyugyo, gintDAME is held at 1 for the pass and restored at the end.
        intDAME = gintDAME
        gintDAME = 1
        If BackFLG = 0 Then
            ' sItteS(0) runs before the Sentaku numbers change, and only when BackFLG is 0.
            Call sItteS(0)
        End If
        ReDim TranTBL(BintSjyugyo + 1)
        For i = 1 To BintSjyugyo
            ' Growth is checked against the current upper bound, so the table ends one slot above
            ' the largest old number met. Example: BintSjyugyo = 2 with old numbers 7 and 1 gives
            ' a table 0..8 with TranTBL(7) = 1 and TranTBL(1) = 2.
            If Sentaku(i).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Sentaku(i).intNum + 1)
            End If
            TranTBL(Sentaku(i).intNum) = i
            Sentaku(i).intNum = i
        Next i
        For m = 1 To gintDay
            For j = 1 To gintHour
                For i = 1 To gintClass
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InClass2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InClass2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            ' There is no range check here, so each entry with intHOPT above 29
                            ' must hold an intNum from 0 to UBound(TranTBL), or the index throws.
                            ' A number that no Sentaku record had maps to 0 and is packed out.
                            If InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT > 29 Then
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                            End If
                            ' Entries with intHOPT of 29 or below keep their number, so the
                            ' mapping done by ReNumJyugyo is not disturbed. Only zero numbers drop
                            ' out.
                            If InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        ' This is the same forward packing as in ReNumJyugyo: positions rise, so
                        ' slot k is always read before it is written.
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InClass2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InClass2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
                ' Rooms repeat the class steps unchanged.
                For i = 1 To gintRoom
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InRoom2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InRoom2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            If InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT > 29 Then
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                            End If
                            If InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InRoom2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InRoom2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
                ' Lessons repeat the class steps unchanged.
                For i = 1 To gintLesson
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InLesson2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InLesson2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            If InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT > 29 Then
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                            End If
                            If InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InLesson2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InLesson2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
                ' Teachers repeat the class steps unchanged.
                For i = 1 To gintTeach
                    Array.Clear(wkAry, 0, wkAry.Length)
                    If InTeach2020(i).DDHH(m)(j).IntNumZero > 0 Then
                        intMAX = InTeach2020(i).DDHH(m)(j).IntNumZero
                        For k = 1 To intMAX
                            If InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT > 29 Then
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = TranTBL(InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum)
                            End If
                            If InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum > 0 Then
                                wkAry(0) = wkAry(0) - (wkAry(0) < 10)
                                wkAry(wkAry(0)) = k
                            End If
                        Next k
                        If wkAry(0) > 0 Then
                            intMAX = wkAry(0)
                            For k = 1 To intMAX
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intNum = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intNum
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intKnum = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intKnum
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intJnum = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intJnum
                                InTeach2020(i).DDHH(m)(j).IntNKJH_AR(k).intHOPT = InTeach2020(i).DDHH(m)(j).IntNKJH_AR(wkAry(k)).intHOPT
                            Next k
                        End If
                    End If
                Next i
            Next j
        Next m
        ' Cleanup mirrors ReNumJyugyo: the table is erased, gintDAME is restored, and
        ' sJSSETALL(True) is called twice.
        Erase TranTBL
        gintDAME = intDAME
        Call sJSSETALL(True)
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' Renumbers Lesson records to 1..gintLesson and maps the lesson references kept outside the
    ''' grids. These are CRLT(0).intL of each JUGYO record, CRLT(1..intCRLTMAX).intL of each Sentaku
    ''' record, rows 1 to 3 of the three option tables, the wkAfterCLTEs table, and the label of
    ''' each open frmLessonS window. Grid entries are not touched here.
    ''' </summary>
    Public Sub ReNumLesson()
        Dim i, j, m, k As Integer
        Dim intDAME As Integer
        Dim intMAX As Integer
        Dim intCNT As Integer
        ' frm is declared as Object, so the form's lblLesson and frmLessonS_DoubleClick members
        ' are reached by late binding.
        Dim frm As Object

        intDAME = gintDAME
        gintDAME = 1
        ' When BackFLG is 0, sItteL runs first, then sItteJ and sItteS if their lists are not
        ' empty, then sItteO, all before any number changes.
        If BackFLG = 0 Then
            Call sItteL(0)
            If gintJyugyo > 0 Then
                Call sItteJ(0)
            End If
            If gintSJyugyo > 0 Then
                Call sItteS(0)
            End If
            Call sItteO()
        End If
        ' The table is built the same way as in ReNumSentaku, and old numbers with no Lesson
        ' record map to 0.
        ReDim TranTBL(gintLesson + 1)
        For i = 1 To gintLesson
            If Lesson(i).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Lesson(i).intNum + 1)
            End If
            TranTBL(Lesson(i).intNum) = i
            Lesson(i).intNum = i
        Next i
        ' Only column 0 of each JUGYO CRLT is remapped, while Sentaku records are remapped in
        ' columns 1..intCRLTMAX.
        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                JUGYO(j).CRLT(0).intL = TranTBL(JUGYO(j).CRLT(0).intL)
            Next j
        End If
        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                intMAX = Sentaku(j).intCRLTMAX
                For i = 1 To intMAX
                    Sentaku(j).CRLT(i).intL = TranTBL(Sentaku(j).CRLT(i).intL)
                Next i
            Next j
        End If
        ' Row 1 of gintOPTKam may be negative, in which case the sign is kept and only the
        ' magnitude goes through TranTBL. Example: with TranTBL(5) = 2, a value of -5 becomes -2
        ' and a value of 5 becomes 2.
        If gintOPTKamMAX > 0 Then
            For i = 1 To gintOPTKamMAX
                If gintOPTKam(1, i) >= 0 Then
                    gintOPTKam(1, i) = TranTBL(gintOPTKam(1, i))
                Else
                    gintOPTKam(1, i) = -(TranTBL(Math.Abs(gintOPTKam(1, i))))
                End If
                gintOPTKam(2, i) = TranTBL(gintOPTKam(2, i))
                gintOPTKam(3, i) = TranTBL(gintOPTKam(3, i))
            Next i
        End If
        ' Rows 1 to 3 of each AfterCL entry are plain lesson numbers, and all three are mapped.
        If gintOPTAfterCLMAX > 0 Then
            For i = 1 To gintOPTAfterCLMAX
                gintOPTAfterCLs(1, i) = TranTBL(gintOPTAfterCLs(1, i))
                gintOPTAfterCLs(2, i) = TranTBL(gintOPTAfterCLs(2, i))
                gintOPTAfterCLs(3, i) = TranTBL(gintOPTAfterCLs(3, i))
            Next i
        End If
        ' AfterTE entries are mapped the same way as AfterCL entries.
        If gintOPTAfterTEMAX > 0 Then
            For i = 1 To gintOPTAfterTEMAX
                gintOPTAfterTEs(1, i) = TranTBL(gintOPTAfterTEs(1, i))
                gintOPTAfterTEs(2, i) = TranTBL(gintOPTAfterTEs(2, i))
                gintOPTAfterTEs(3, i) = TranTBL(gintOPTAfterTEs(3, i))
            Next i
        End If
        ' The Try covers only wkAfterCLTEs. Any exception there, such as a value past the table,
        ' ends that loop silently, and the method carries on with the open windows.
        Try
            If Not wkAfterCLTEs Is Nothing Then
                ' Columns 1 to 100 are mapped whatever they contain, so a shorter array ends the
                ' loop at its first missing column.
                For i = 1 To 100
                    wkAfterCLTEs(1, i) = TranTBL(wkAfterCLTEs(1, i))
                    wkAfterCLTEs(2, i) = TranTBL(wkAfterCLTEs(2, i))
                    wkAfterCLTEs(3, i) = TranTBL(wkAfterCLTEs(3, i))
                Next i
            End If
        Catch ex As Exception

        End Try
        ' Each open frmLessonS child shows a lesson number in lblLesson. That number is mapped to
        ' the new one, and the form's double-click handler is then called with the new label in
        ' place. Val yields 0 for non-numeric text, which then reads TranTBL(0).
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmLessonS" = frm.Name Then
                frm.lblLesson.Text = CStr(TranTBL(CInt(Val(frm.lblLesson.Text))))
                Call frm.frmLessonS_DoubleClick(frm, New System.EventArgs())
            End If
        Next
        ' Cleanup follows the same order as the other renumbering passes.
        Erase TranTBL
        gintDAME = intDAME
        Call sJSSETALL(True)
        Call sJSSETALL(True)
    End Sub
    ''' <summary>
    ''' Sets to 0 any lesson reference in rows 1 to 3 of the three option tables that is above
    ''' gintLesson. Values at or below the count, negatives included, are kept. The function has no
    ''' return type and sets no result, so it returns Nothing, and any exception is swallowed.
    ''' </summary>
    Public Function VerifyOPTs_Lessons()
        'OPT_KAM
        Try
            If gintOPTKamMAX > 0 Then
                For j As Integer = 1 To gintOPTKamMAX
                    ' Only the upper bound is checked. With gintLesson = 12, a 13 becomes 0 while
                    ' 12 and -3 stay.
                    If (gintOPTKam(1, j) > gintLesson) Then
                        gintOPTKam(1, j) = 0
                    End If
                    If (gintOPTKam(2, j) > gintLesson) Then
                        gintOPTKam(2, j) = 0
                    End If
                    If (gintOPTKam(3, j) > gintLesson) Then
                        gintOPTKam(3, j) = 0
                    End If
                Next j
            End If
            'OPT_FST33
            If gintOPTAfterCLMAX > 0 Then
                For j As Integer = 1 To gintOPTAfterCLMAX
                    If (gintOPTAfterCLs(1, j) > gintLesson) Then
                        gintOPTAfterCLs(1, j) = 0
                    End If
                    If (gintOPTAfterCLs(2, j) > gintLesson) Then
                        gintOPTAfterCLs(2, j) = 0
                    End If
                    If (gintOPTAfterCLs(3, j) > gintLesson) Then
                        gintOPTAfterCLs(3, j) = 0
                    End If
                Next j
            End If
            'OPT_LAL33
            If gintOPTAfterTEMAX > 0 Then
                For j As Integer = 1 To gintOPTAfterTEMAX
                    If (gintOPTAfterTEs(1, j) > gintLesson) Then
                        gintOPTAfterTEs(1, j) = 0
                    End If
                    If (gintOPTAfterTEs(2, j) > gintLesson) Then
                        gintOPTAfterTEs(2, j) = 0
                    End If
                    If (gintOPTAfterTEs(3, j) > gintLesson) Then
                        gintOPTAfterTEs(3, j) = 0
                    End If
                Next j
            End If
        Catch ex As Exception

        End Try
    End Function
    Public Function fsMTrim(ByVal strS As String) As String
        Dim i As Integer
        Dim wLen As Integer
        Dim vc As String

        ' The result starts empty, so an empty input returns an empty string.
        fsMTrim = ""
        wLen = Len(strS)
        If wLen = 0 Then
            Exit Function
        End If
        For i = 1 To wLen
            vc = Mid(strS, i, 1)
            ' Characters are tested one at a time, and the kept ones are appended in their
            ' original order.
            If vc <> "　" And vc <> " " And vc <> "" Then
                fsMTrim = fsMTrim & vc
            End If
        Next i

    End Function

End Module
