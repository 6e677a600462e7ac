' Splits, copies, reassigns and sorts the entries of the shared JUGYO array, and builds display
' text for a class, room or teacher. Each JUGYO entry holds numMAX slots; each slot has a day
' number (intDnum), an hour number (intHnum) and an intNKJH record with a group number (intJnum),
' a position (intKnum) and an option code (intHOPT). fJSplit and fJSplit2 move part of an entry's
' slots into a new entry appended after index gintJyugyo, and pass its index back through their
' ByRef arguments. They treat gintJyugyo as the last used index and keep one spare initialized
' entry after it. The text builders return "" for an index outside 1 to the matching count.
Option Strict Off
Option Explicit On

Imports SolvaNex.Define2

Partial Module MainAndSub
    ''' <summary>
    ''' Detaches group Jn of entry JJ into a new entry. It first counts the slots whose intJnum is
    ''' Jn. If that count covers every slot, which also happens when numMAX is 0, nothing changes
    ''' and the result is 1. Otherwise the new entry keeps only those slots, renumbered as one group
    ''' 1, and JJ closes the gap. JJ and Jn then name the new entry and its group 1, and the result
    ''' is 0. The shift needs the group's slots to be contiguous and groups to ascend by slot.
    ''' </summary>
    Public Function fJSplit(ByRef JJ As Integer, ByRef Jn As Integer) As Integer
        Dim z As Integer
        Dim j As Integer = 0
        Dim n As Integer
        Dim k As Integer
        For z = 1 To JUGYO(JJ).numMAX
            If Jn = JUGYO(JJ).intNKJH(z).intJnum Then j = j + 1
        Next
        ' E.g. intJnum 1,1,3,3,5 and Jn 3 give j 2. The new entry gets old slots 3 and 4 as slots
        ' 1 and 2, group 1, intKnum 1 and 2. JJ keeps 1,1, and old slot 5 moves to slot 3 as group
        ' 5 - 2 = 3, leaving numMAX 3.
        If j = JUGYO(JJ).numMAX Then
            fJSplit = 1
        Else
            gintJyugyo = gintJyugyo + 1
            ' ReDim to gintJyugyo + 1 keeps one spare entry past the new last index, and it is
            ' initialized here so that entry is not left blank.
            ReDim Preserve JUGYO(gintJyugyo + 1)
            JUGYO(gintJyugyo + 1).Initialize()
            ' The clone brings over every field of JJ. The loop below rebuilds only the slot
            ' arrays, so all other fields of the new entry match JJ.
            JUGYO(gintJyugyo) = tJYUGYOClones(JUGYO(JJ))
            Call sItteJ(gintJyugyo)
            JUGYO(gintJyugyo).numMAX = 0
            ' The bound is JJ's numMAX before it drops by j, so every old slot is visited.
            ' Clearing slot z of the new entry first removes the cloned values that are not
            ' picked.
            For z = 1 To JUGYO(JJ).numMAX
                JUGYO(gintJyugyo).intDnum(z) = 0
                JUGYO(gintJyugyo).intHnum(z) = 0
                JUGYO(gintJyugyo).intNKJH(z).intJnum = 0
                JUGYO(gintJyugyo).intNKJH(z).intKnum = 0
                JUGYO(gintJyugyo).intNKJH(z).intHOPT = 0
                If Jn = JUGYO(JJ).intNKJH(z).intJnum Then
                    ' Picked slots are packed in order from slot 1, so a slot's intKnum equals its
                    ' new position.
                    JUGYO(gintJyugyo).numMAX = JUGYO(gintJyugyo).numMAX + 1
                    JUGYO(gintJyugyo).intDnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intDnum(z)
                    JUGYO(gintJyugyo).intHnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHnum(z)
                    JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intHOPT = JUGYO(JJ).intNKJH(z).intHOPT
                    JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intJnum = 1
                    JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intKnum = JUGYO(gintJyugyo).numMAX
                End If
                ' Slot z is copied out above before it is overwritten here. With z ascending, slot
                ' z + j is still unmodified when read. Only slots of group Jn or later move down
                ' by j, and their group numbers drop by j with them, as a group is numbered by
                ' the intKnum of its first slot.
                If Jn <= JUGYO(JJ).intNKJH(z).intJnum Then
                    ' Slot indexes past 32 are never read; a slot whose source would lie past 32
                    ' is cleared instead.
                    If z + j <= 32 Then
                        JUGYO(JJ).intDnum(z) = JUGYO(JJ).intDnum(z + j)
                        JUGYO(JJ).intHnum(z) = JUGYO(JJ).intHnum(z + j)
                        JUGYO(JJ).intNKJH(z).intHOPT = JUGYO(JJ).intNKJH(z + j).intHOPT
                        ' intKnum is left in place in slots that move.
                        JUGYO(JJ).intNKJH(z).intJnum = JUGYO(JJ).intNKJH(z + j).intJnum - j
                    Else
                        JUGYO(JJ).intDnum(z) = 0
                        JUGYO(JJ).intHnum(z) = 0
                        JUGYO(JJ).intNKJH(z).intHOPT = 0
                        JUGYO(JJ).intNKJH(z).intJnum = 0
                        JUGYO(JJ).intNKJH(z).intKnum = 0
                    End If
                End If
            Next
            JUGYO(JJ).numMAX = JUGYO(JJ).numMAX - j
            ' JJ and Jn are ByRef, so the caller's variables now name the new entry and its only
            ' group.
            JJ = gintJyugyo
            Jn = 1
            fJSplit = 0
        End If
    End Function
    ''' <summary>
    ''' Detaches the slot whose intKnum is KN from entry JJ into a new entry, then renumbers JJ's
    ''' groups from day and hour alone. The result is 1 with nothing changed when every slot
    ''' matches, including numMAX 0. Otherwise the result is 0, with JJ and KN naming the new entry
    ''' and its slot 1. If several slots match, the new entry keeps only the last one, because
    ''' numMAX is reset to 1 on each match.
    ''' </summary>
    Public Function fJSplit2(ByRef JJ As Integer, ByRef KN As Integer) As Integer
        Dim z, n, k As Integer
        Dim j As Integer = 0
        Dim DayTmp As Integer
        Dim HoudaiTmp As Integer
        For k = 1 To JUGYO(JJ).numMAX
            If KN = JUGYO(JJ).intNKJH(k).intKnum Then j = j + 1
        Next
        If j = JUGYO(JJ).numMAX Then
            fJSplit2 = 1
        Else
            gintJyugyo = gintJyugyo + 1
            ReDim Preserve JUGYO(gintJyugyo + 1)
            JUGYO(gintJyugyo + 1).Initialize()
            JUGYO(gintJyugyo) = tJYUGYOClones(JUGYO(JJ))
            Call sItteJ(gintJyugyo)
            JUGYO(gintJyugyo).numMAX = 0
            For k = 1 To JUGYO(JJ).numMAX
                JUGYO(gintJyugyo).intDnum(k) = 0
                JUGYO(gintJyugyo).intHnum(k) = 0
                JUGYO(gintJyugyo).intNKJH(k).intJnum = 0
                JUGYO(gintJyugyo).intNKJH(k).intKnum = 0
                JUGYO(gintJyugyo).intNKJH(k).intHOPT = 0
                If KN = JUGYO(JJ).intNKJH(k).intKnum Then
                    JUGYO(gintJyugyo).numMAX = 1
                    JUGYO(gintJyugyo).intDnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intDnum(k)
                    JUGYO(gintJyugyo).intHnum(JUGYO(gintJyugyo).numMAX) = JUGYO(JJ).intHnum(k)
                    ' The moved slot stands alone, with code 10, group 1 and position 1.
                    JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intHOPT = 10
                    JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intJnum = 1
                    JUGYO(gintJyugyo).intNKJH(JUGYO(gintJyugyo).numMAX).intKnum = 1
                End If
                ' Slots at or after position KN move down by j. Unlike fJSplit, intJnum is copied
                ' unchanged here, because it is rebuilt below.
                If KN <= JUGYO(JJ).intNKJH(k).intKnum Then
                    If k + j <= 32 Then
                        JUGYO(JJ).intDnum(k) = JUGYO(JJ).intDnum(k + j)
                        JUGYO(JJ).intHnum(k) = JUGYO(JJ).intHnum(k + j)
                        JUGYO(JJ).intNKJH(k).intHOPT = JUGYO(JJ).intNKJH(k + j).intHOPT
                        JUGYO(JJ).intNKJH(k).intJnum = JUGYO(JJ).intNKJH(k + j).intJnum
                    Else
                        JUGYO(JJ).intDnum(k) = 0
                        JUGYO(JJ).intHnum(k) = 0
                        JUGYO(JJ).intNKJH(k).intHOPT = 0
                        JUGYO(JJ).intNKJH(k).intJnum = 0
                        JUGYO(JJ).intNKJH(k).intKnum = 0
                    End If
                End If
            Next

            JUGYO(JJ).numMAX = JUGYO(JJ).numMAX - j
            HoudaiTmp = 10
            DayTmp = 10
            ' Slot 0 seeds the running group number. Slot 1 gets group 1, and each later slot gets
            ' one more than the slot before it unless it is merged below.
            JUGYO(JJ).intNKJH(0).intJnum = 0
            For k = 1 To JUGYO(JJ).numMAX
                JUGYO(JJ).intNKJH(k).intJnum = JUGYO(JJ).intNKJH(k - 1).intJnum + 1
                ' Each code is reduced to its base kind, 10 or 20, with anything else taken as 10,
                ' before runs are marked again.
                Select Case JUGYO(JJ).intNKJH(k).intHOPT
                    Case 10 To 13 ' 前 or 前３間
                        JUGYO(JJ).intNKJH(k).intHOPT = 10   ' 前
                    Case 20 To 23 ' 後 or 後３間
                        JUGYO(JJ).intNKJH(k).intHOPT = 20   ' 後
                    Case Else
                        JUGYO(JJ).intNKJH(k).intHOPT = 10   ' 前
                End Select

                If k > 1 Then
                    ' Same day and consecutive hours make a run: slot k joins the group of k - 1,
                    ' and the kind of slot k picks the codes for both. Slot k - 1 becomes 12 or 22
                    ' if it was already 13 or 23, otherwise 11 or 21, and slot k becomes 13 or 23.
                    ' E.g. day 2, hours 3, 4, 5, all code 10, give groups 1,1,1 and codes 11, 12,
                    ' 13.
                    If JUGYO(JJ).intDnum(k - 1) = JUGYO(JJ).intDnum(k) And JUGYO(JJ).intHnum(k - 1) = JUGYO(JJ).intHnum(k) - 1 Then
                        JUGYO(JJ).intNKJH(k).intJnum = JUGYO(JJ).intNKJH(k - 1).intJnum
                        If JUGYO(JJ).intNKJH(k).intHOPT > 19 Then   ' k 後 or後３間
                            If JUGYO(JJ).intNKJH(k - 1).intHOPT = 23 Then
                                JUGYO(JJ).intNKJH(k - 1).intHOPT = 22   ' k - 1 は 後３間
                            Else
                                JUGYO(JJ).intNKJH(k - 1).intHOPT = 21   ' k - 1 は 後 
                            End If
                            JUGYO(JJ).intNKJH(k).intHOPT = 23           ' k は    後３間
                        Else                                    ' k 前 or前３間
                            If JUGYO(JJ).intNKJH(k - 1).intHOPT = 13 Then
                                JUGYO(JJ).intNKJH(k - 1).intHOPT = 12   ' k - 1 は 前３間  
                            Else
                                JUGYO(JJ).intNKJH(k - 1).intHOPT = 11   ' k - 1 は 前
                            End If
                            JUGYO(JJ).intNKJH(k).intHOPT = 13           ' k は    前３間
                        End If
                    End If
                End If
            Next

            JJ = gintJyugyo
            KN = 1

            fJSplit2 = 0
        End If
    End Function
    ''' <summary>
    ''' Copies each record of pJyugyo into JUGYO in array order, starting at index popIndexj. JUGYO
    ''' grows first when the last target index would fall past its end.
    ''' </summary>
    Public Sub AddJyuGyoRange(pJyugyo() As TblAllJYUGYO, popIndexj As Integer)
        Dim intZCount As Integer
        intZCount = popIndexj

        Dim indexj1 As Integer = intZCount + pJyugyo.Length
        ' E.g. popIndexj 5 and three records give indexj1 8. A JUGYO of length 6 grows to upper
        ' bound 8 (length 9), and the records go to 5, 6 and 7. A length of exactly 8 needs no
        ' growth.
        If indexj1 > JUGYO.Length Then      '追加しようとしている授業数にJUGYOの配列数が足りない場合
            ReDim Preserve JUGYO(intZCount + pJyugyo.Length)   '次の授業数まで配列を増やす。
            ' Every entry is checked, but only those whose iOPT is Nothing, such as the ones ReDim
            ' just added, are initialized. Filled entries are not touched.
            For i As Integer = 0 To JUGYO.Length - 1
                If JUGYO(i).iOPT Is Nothing Then
                    JUGYO(i).Initialize()
                End If
            Next
        End If
        ' The lambda advances the captured intZCount, so each record lands one index after the one
        ' before. Array.Copy of usZMAX elements throws if either array is shorter than that.
        Array.ForEach(pJyugyo, Sub(Jyugyo)
                                   System.Array.Copy(Jyugyo.intDnum, 0, JUGYO(intZCount).intDnum, 0, usZMAX)
                                   System.Array.Copy(Jyugyo.intHnum, 0, JUGYO(intZCount).intHnum, 0, usZMAX)
                                   System.Array.Copy(Jyugyo.CRLT, 0, JUGYO(intZCount).CRLT, 0, usZMAX)
                                   JUGYO(intZCount).numMAX = Jyugyo.numMAX
                                   JUGYO(intZCount).strName = Jyugyo.strName
                                   System.Array.Copy(Jyugyo.intNKJH, 0, JUGYO(intZCount).intNKJH, 0, usZMAX)
                                   JUGYO(intZCount).intIdeaNum = Jyugyo.intIdeaNum
                                   JUGYO(intZCount).intLHRNum = Jyugyo.intLHRNum
                                   JUGYO(intZCount).intWARIN = Jyugyo.intWARIN
                                   JUGYO(intZCount).numMAXRoom = Jyugyo.numMAXRoom
                                   System.Array.Copy(Jyugyo.intRCin, 0, JUGYO(intZCount).intRCin, 0, usZMAX)
                                   JUGYO(intZCount).intLinkNum = Jyugyo.intLinkNum
                                   ' Clone gives the target new intNKJH and iOPT arrays of its own
                                   ' instead of the source's arrays. This replaces the intNKJH
                                   ' array filled by the copy above.
                                   JUGYO(intZCount).intNKJH = Jyugyo.intNKJH.Clone '0から
                                   JUGYO(intZCount).iOPT = Jyugyo.iOPT.Clone
                                   intZCount += 1
                               End Sub)
    End Sub
    ''' <summary>
    ''' Moves teacher TT from class CC to class NewCC in entries whose trimmed subject name is in
    ''' the fixed list or equals GSTRLHRname. On the CC side, the teacher is set to 0. On the NewCC
    ''' side, entries with another teacher go through sJchange or sSchange with code 4, the current
    ''' teacher and TT. JUGYO entries are tested only at CRLT(0); Sentaku entries are tested at CRLT
    ''' 1 to intCRLTMAX.
    ''' </summary>
    Public Sub sSJTanninCHG(ByRef TT As Integer, ByRef CC As Short, ByRef NewCC As Short)
        Dim i, j As Short
        Dim subject As String
        sItteJ(0)
        sItteS(0)
        For j = 1 To gintJyugyo
            ' Only entries still held by TT are cleared; other teachers of class CC keep their
            ' entries.
            If JUGYO(j).CRLT(0).intC = CC And JUGYO(j).CRLT(0).intT = TT Then '旧担任
                subject = Trim(Lesson(JUGYO(j).CRLT(0).intL).strName)
                If (subject = "ＬＨＲ" OrElse subject = "LHR" OrElse subject = "学活" _
               OrElse subject = "学級活動" OrElse subject = "がっかつ" OrElse subject = "どうとく" OrElse subject = "道徳" _
               OrElse subject = "総合" OrElse subject = "総合的学習" OrElse subject = "課題研究") _
               OrElse subject = GSTRLHRname Then
                    JUGYO(j).CRLT(0).intT = 0
                End If
            End If
            ' This test runs after the one above on the same entry. So when NewCC equals CC and TT
            ' is not 0, the teacher 0 just written is what goes to sJchange.
            If JUGYO(j).CRLT(0).intC = NewCC And JUGYO(j).CRLT(0).intT <> TT Then '新担任
                subject = Trim(Lesson(JUGYO(j).CRLT(0).intL).strName)
                If (subject = "ＬＨＲ" OrElse subject = "LHR" OrElse subject = "学活" _
               OrElse subject = "学級活動" OrElse subject = "がっかつ" OrElse subject = "どうとく" OrElse subject = "道徳" _
               OrElse subject = "総合" OrElse subject = "総合的学習" OrElse subject = "課題研究") _
               OrElse subject = GSTRLHRname Then
                    Call sJchange(j, 4, JUGYO(j).CRLT(0).intT, TT)
                End If
            End If
        Next
        ' A Sentaku entry holds several class, subject, teacher and room sets. Each set is tested
        ' the same way, and sSchange also receives the set index j.
        For i = 1 To gintSJyugyo
            For j = 1 To Sentaku(i).intCRLTMAX
                If Sentaku(i).CRLT(j).intC = CC And Sentaku(i).CRLT(j).intT = TT Then '旧担任
                    subject = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName)
                    If (subject = "ＬＨＲ" OrElse subject = "LHR" OrElse subject = "学活" _
                   OrElse subject = "学級活動" OrElse subject = "がっかつ" OrElse subject = "どうとく" OrElse subject = "道徳" _
                   OrElse subject = "総合" OrElse subject = "総合的学習" OrElse subject = "課題研究") _
                   OrElse subject = GSTRLHRname Then
                        Sentaku(i).CRLT(j).intT = 0
                    End If
                End If
                If Sentaku(i).CRLT(j).intC = NewCC And Sentaku(i).CRLT(j).intT <> TT Then '新担任
                    subject = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName)
                    If (subject = "ＬＨＲ" OrElse subject = "LHR" OrElse subject = "学活" _
                   OrElse subject = "学級活動" OrElse subject = "がっかつ" OrElse subject = "どうとく" OrElse subject = "道徳" _
                   OrElse subject = "総合" OrElse subject = "総合的学習" OrElse subject = "課題研究") _
                   OrElse subject = GSTRLHRname Then
                        Call sSchange(i, 4, Sentaku(i).CRLT(j).intT, TT, j)
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Compares two lessons by the sorted distinct teachers, subjects, classes or rooms (SFlg 1 to
    ''' 4). Returns 1 when s1 should come after s2, otherwise 0. Equal lists are ordered by intNum.
    ''' </summary>
    Public Function funSComp(ByRef s1 As TblAllJYUGYO, ByRef s2 As TblAllJYUGYO, ByRef SFlg As Integer) As Integer
        Dim z As Integer
        Dim w As Integer
        Dim s1Num(40) As Integer
        Dim s1work As Integer
        Dim s2Num(40) As Integer
        Dim s2work As Integer
        Dim x As Integer
        Dim swp As Integer
        Dim y As Integer
        ' The list is built by insertion into s1Num from index 1, skipping repeats, with s1work as
        ' the next free index. s1Num(0) holds intCRLTMAX, not the distinct count. The arrays have
        ' 41 elements, so index 40 is the highest one.
        s1work = 1
        s1Num(0) = s1.intCRLTMAX
        'sort
        For x = 1 To s1.intCRLTMAX
            Select Case SFlg
                Case 1
                    swp = s1.CRLT(x).intT
                Case 2
                    swp = s1.CRLT(x).intL
                Case 3
                    swp = s1.CRLT(x).intC
                Case 4
                    swp = s1.CRLT(x).intR
            End Select
            If s1work > 1 Then
                For y = 1 To s1work - 1

                    ' A repeat sets swp to 0, so the count below does not grow.
                    If s1Num(y) = swp Then
                        swp = 0
                        Exit For
                    End If
                    ' Larger values move up one place to open index y for swp.
                    If s1Num(y) > swp Then
                        For w = s1work - 1 To y Step -1

                            s1Num(w + 1) = s1Num(w)
                        Next
                        s1Num(y) = swp
                        Exit For
                    End If
                    ' Reaching the last filled index with a larger swp appends swp after it.
                    If y = s1work - 1 And swp > s1Num(y) Then
                        s1Num(y + 1) = swp
                    End If
                Next

                If swp <> 0 Then
                    s1work = s1work + 1
                End If
            Else
                ' The first value goes straight to index 1.
                s1Num(1) = swp
                s1work = s1work + 1
            End If
        Next
        'data
        s2work = 1
        ' s2's list is built the same way as s1's.
        s2Num(0) = s2.intCRLTMAX
        'sort
        For x = 1 To s2.intCRLTMAX

            Select Case SFlg
                Case 1
                    swp = s2.CRLT(x).intT
                Case 2
                    swp = s2.CRLT(x).intL
                Case 3
                    swp = s2.CRLT(x).intC
                Case 4
                    swp = s2.CRLT(x).intR
            End Select
            If s2work > 1 Then
                For y = 1 To s2work - 1

                    If s2Num(y) = swp Then
                        swp = 0
                        Exit For
                    End If
                    If s2Num(y) > swp Then
                        For w = s2work - 1 To y Step -1

                            s2Num(w + 1) = s2Num(w)
                        Next
                        s2Num(y) = swp
                        Exit For
                    End If
                    If y = s2work - 1 And swp > s2Num(y) Then
                        s2Num(y + 1) = swp
                    End If
                Next

                If swp <> 0 Then
                    s2work = s2work + 1
                End If
            Else
                s2Num(1) = swp
                s2work = s2work + 1
            End If
        Next


        funSComp = 0
        ' Comparison runs to one past the smaller intCRLTMAX. A distinct count never exceeds
        ' intCRLTMAX, and Dim starts every element at 0, so this reaches a 0 that marks the end of
        ' the shorter list.
        If s1Num(0) > s2Num(0) Then
            s1work = s2Num(0) + 1
        Else
            s1work = s1Num(0) + 1
        End If
        For z = 1 To s1work


            ' An ended s1 list sorts first, unless s2 ended too; then the larger intNum sorts
            ' after. E.g. with SFlg 1, teachers 7,3,7 against 3,9 give lists 3,7 and 3,9; index 2
            ' has 7 < 9, so the result is 0. Lists 2,5 against 2,5,7 end s1 first at index 3, also
            ' giving 0.
            If Not (s1Num(z) > 0) Then
                If s2Num(z) = 0 Then
                    If s2.intNum < s1.intNum Then
                        funSComp = 1
                        Exit For
                    End If
                    Exit For
                Else

                    Exit For
                End If
            End If
            ' s2 has ended while s1 still has values, so s1 sorts after.
            If Not (s2Num(z) > 0) Then
                If s1Num(z) = 0 Then
                    Exit For
                Else

                    funSComp = 1
                    Exit For
                End If
            End If
            If s1Num(z) > s2Num(z) Then

                funSComp = 1
                Exit For
            End If
            If s1Num(z) < s2Num(z) Then
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Builds a class's text: a name line, then a teacher line from strZoku3 or a no-teacher line,
    ''' then school, strZoku1 and the special-class note, each on its own line. The result is "" for
    ''' CC outside 1 to gintClass.
    ''' </summary>
    Public Function fstrCCOpt(ByRef CC As Integer) As Object
        Dim strTannin As String
        Dim strCCZokusei As String
        Dim strCCGakkou As String

        fstrCCOpt = ""
        If CC <= 0 Or CC > gintClass Then Exit Function

        strTannin = ""
        strCCZokusei = ""
        strCCGakkou = ""
        If Class_Renamed(CC).strZoku3 <> "" Then
            strTannin = "担任 " & Trim(Class_Renamed(CC).strZoku3)
        End If
        If Class_Renamed(CC).strsCHOOL <> "" Then
            If strCCZokusei <> "" Then strCCZokusei = strCCZokusei & vbCrLf
            strCCZokusei = strCCZokusei & "学校区分 " & Class_Renamed(CC).strsCHOOL.Trim
        End If
        If Class_Renamed(CC).strZoku1 <> "" Then
            If strCCZokusei <> "" Then strCCZokusei = strCCZokusei & vbCrLf
            strCCZokusei = strCCZokusei & Class_Renamed(CC).strZoku1.Trim
        End If
        If Class_Renamed(CC).intSpecialP >= 1 Then
            If strCCZokusei <> "" Then strCCZokusei = strCCZokusei & vbCrLf
            strCCZokusei = strCCZokusei & "休暇設定用クラス"
        End If
        ' The leading line break puts the attribute lines under the teacher line; with no
        ' attributes, nothing is added.
        If strCCZokusei <> "" Then strCCZokusei = vbCrLf & strCCZokusei
        If strTannin = "" Then
            fstrCCOpt = "ｸﾗｽ:" & Trim(Class_Renamed(CC).strName) & vbCrLf & "担任設定なし" & strCCZokusei
        Else
            fstrCCOpt = "ｸﾗｽ:" & Trim(Class_Renamed(CC).strName) & vbCrLf & strTannin & strCCZokusei
        End If

    End Function

    ''' <summary>
    ''' Gives the room name, adding the capacity after 、 only when intLEN is not 1. The result is ""
    ''' for RR outside 1 to gintRoom. Option Strict Off lets Trim take the number intLEN and return
    ''' its text.
    ''' </summary>
    Public Function fstrRROpt(ByRef RR As Integer) As Object
        Dim strLEN As String

        fstrRROpt = ""
        If RR <= 0 Or RR > gintRoom Then Exit Function

        strLEN = ""
        If Room(RR).intLEN <> 1 Then
            strLEN = strLEN & "同時収容数 " & Trim(Room(RR).intLEN)
        End If
        If strLEN = "" Then
            fstrRROpt = "教室:" & Trim(Room(RR).strName)
        Else
            fstrRROpt = "教室:" & Trim(Room(RR).strName) & "、" & strLEN
        End If
    End Function
    ''' <summary>
    ''' Builds a teacher's text: a name line, then strZoku6, strZoku4, strZoku5 and two flags joined
    ''' by 、 on one line, then each later setting on its own line. A setting shows when it is above
    ''' 0, except opt1JKN, which must be exactly 1, and optRENBRK, which shows when it is 0. The
    ''' result is "" for TT outside 1 to gintTeach.
    ''' </summary>
    Public Function fstrTTOpt(ByRef TT As Integer) As Object
        Dim stTOpt As String

        fstrTTOpt = ""
        If TT <= 0 Or TT > gintTeach Then Exit Function

        stTOpt = ""
        If Trim(Teach(TT).strZoku6) <> "" Then
            If stTOpt <> "" Then stTOpt = stTOpt & "、"
            stTOpt = stTOpt & Trim(Teach(TT).strZoku6)
        End If
        If Trim(Teach(TT).strZoku4) <> "" Then
            If stTOpt <> "" Then stTOpt = stTOpt & "、"
            stTOpt = stTOpt & Trim(Teach(TT).strZoku4)
        End If
        If Trim(Teach(TT).strZoku5) <> "" Then
            If stTOpt <> "" Then stTOpt = stTOpt & "、"
            stTOpt = stTOpt & Trim(Teach(TT).strZoku5)
        End If

        If Teach(TT).optRENZOK > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & "、"
            stTOpt = stTOpt & "連続可"
        End If
        If Teach(TT).opt1JKN = 1 Then
            If stTOpt <> "" Then stTOpt = stTOpt & "、"
            stTOpt = stTOpt & "休憩不要"
        End If

        If Teach(TT).optMAX > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "上限 " & Teach(TT).optMAX & "時間/日"
        End If
        If Teach(TT).optRENs > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "連続 " & Teach(TT).optRENs & "時間/日"
        End If
        If Teach(TT).optRENBRK = 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "昼休みで区切る"
        End If

        If Teach(TT).optNJKN > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "空き " & Teach(TT).optNJKN & "時間/日"
        End If
        If Teach(TT).opt1JKin > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "　禁制＝空き時間"
        End If
        If Teach(TT).optGOZEN > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "　午前に確保"
        End If
        If Teach(TT).optONAJ > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "同ｸﾗｽ２度なし"
        End If
        If Teach(TT).optTCLSRen > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "同ｸﾗｽ連続なし"
        End If
        If Teach(TT).optSameGakunen > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "違う学年連続なし"
        End If
        If Teach(TT).optSameSchool > 0 Then
            If stTOpt <> "" Then stTOpt = stTOpt & vbCrLf
            stTOpt = stTOpt & "違う学校連続なし"


        End If
        ' With no settings, the text is the name line alone, with no trailing line break.
        If stTOpt = "" Then
            fstrTTOpt = "先生:" & Trim(Teach(TT).strName)
        Else
            ' E.g. strZoku6 "国語", optRENZOK 1 and optMAX 5 give "先生:<name>", "国語、連続可", "上限
            ' 5時間/日" and "昼休みで区切る" (optRENBRK 0) on four lines.
            fstrTTOpt = "先生:" & Trim(Teach(TT).strName) & vbCrLf & stTOpt
        End If
    End Function
End Module
