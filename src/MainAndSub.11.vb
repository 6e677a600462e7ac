' Sorts the AIgogo.NOKORI table, places JUGYO and Sentaku entries into day/hour slots through the
' AIgogo setter routines, and finds or repaints MDI child forms of mdi2020. Both placement
' routines follow one pattern. Each item's iOPT grid starts as a copy of gintKihon.iNM, and every
' positive day/hour pair writes its intHOPT into that grid. An entry whose intHOPT is above a
' threshold and that has a slot goes to the fixed setter; the others go to the normal setter, and
' gintKOMA and gintNOKORI are counted along the way. Consecutive entries sharing an intJnum are
' placed once, tracked through the previous value held in a.
Partial Module MainAndSub
    ''' <summary>
    ''' Sorts AIgogo.NOKORI in place by one of four key pairs chosen by index, and 0 leaves it
    ''' untouched. Element 0's intNum gives the used count, so the array is first cut or padded to
    ''' intNum + 1 elements: intNum = 5 gives indices 0 to 5.
    ''' </summary>
    Public Sub SsortNokori(ByVal index As Integer)
        Select Case index
            Case 0
            Case 1
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                ' Orders by intC, then by intL on ties, and the comparer returns the plain
                ' difference of the keys.
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI) If(left.intC = right.intC,
                    left.intL - right.intL,
                    left.intC - right.intC))
            Case 2
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                ' Orders by intR, then by intT on ties.
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI) If(left.intR = right.intR,
                    left.intT - right.intT,
                    left.intR - right.intR))
            Case 3
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                ' Orders by intL, then by intC on ties.
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI) If(left.intL = right.intL,
                    left.intC - right.intC,
                    left.intL - right.intL))
            Case 4
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                ' Orders by intT, then by intC on ties.
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI) If(left.intT = right.intT,
                    left.intC - right.intC,
                    left.intT - right.intT))
        End Select
    End Sub
    ''' <summary>
    ''' Runs once per pass over items 1 to gintJyugyo.
    ''' </summary>
    Public Sub SETAllJUGYOSub()
        Dim i, j, k, m, J_Day, J_Hor, a, u As Integer
        If gintJyugyo <= 0 Then Exit Sub
        For i = 1 To gintJyugyo
            ' Each item gets its own grid copy, so the writes below never reach gintKihon.iNM.
            JUGYO(i).iOPT = CType(gintKihon.iNM.Clone, Integer(,))

            ' All four CRLT(0) keys must be set, but a zero intR is allowed when gSPFlg2 >= 5 and
            ' a zero intT when gSPFlg >= 5. In that case the slots are kept.
            If JUGYO(i).CRLT(0).intC <> 0 And (JUGYO(i).CRLT(0).intR <> 0 Or gSPFlg2 >= 5) And JUGYO(i).CRLT(0).intL <> 0 And (JUGYO(i).CRLT(0).intT <> 0 Or gSPFlg >= 5) Then
            Else
                ' And binds tighter than Or here, so slots are cleared only for a zero intC or
                ' intL, or a zero intR/intT whose flag is 0. With gSPFlg2 = 3 and intR = 0, both
                ' tests fail and the slots survive.
                If JUGYO(i).CRLT(0).intC = 0 Or JUGYO(i).CRLT(0).intR = 0 And gSPFlg2 = 0 Or JUGYO(i).CRLT(0).intL = 0 Or JUGYO(i).CRLT(0).intT = 0 And gSPFlg = 0 Then
                    For u = 1 To JUGYO(i).numMAX
                        JUGYO(i).intDnum(u) = 0 : JUGYO(i).intHnum(u) = 0
                    Next
                End If
            End If

            If JUGYO(i).numMAX <= 0 Then Continue For
            a = 0

            ' Negative day or hour values are reset to 0, so a nonzero slot below means a positive
            ' one.
            For u = 1 To JUGYO(i).numMAX
                If JUGYO(i).intDnum(u) > 0 And JUGYO(i).intHnum(u) > 0 Then
                    JUGYO(i).iOPT(JUGYO(i).intDnum(u), JUGYO(i).intHnum(u)) = JUGYO(i).intNKJH(u).intHOPT
                ElseIf JUGYO(i).intDnum(u) < 0 OrElse JUGYO(i).intHnum(u) < 0 Then
                    JUGYO(i).intDnum(u) = 0 : JUGYO(i).intHnum(u) = 0
                End If
                ' k is the number of entries, this one included, that share this entry's intJnum,
                ' and it is passed to the setter.
                k = 0
                For j = 1 To JUGYO(i).numMAX
                    If JUGYO(i).intNKJH(u).intJnum = JUGYO(i).intNKJH(j).intJnum Then k += 1
                Next j
                ' An intHOPT above 19 with a slot takes the fixed path. Without a slot, intHOPT
                ' drops by 10 until it reaches 19 or less, and the drop is stored. For example, 35
                ' with no slot becomes 25, then 15, and goes to L0.
                Do
                    If JUGYO(i).intNKJH(u).intHOPT <= 19 Then GoTo L0
                    J_Day = JUGYO(i).intDnum(u) : J_Hor = JUGYO(i).intHnum(u)

                    If J_Day <> 0 AndAlso J_Hor <> 0 Then Exit Do
                    JUGYO(i).intNKJH(u).intHOPT -= 10S
                Loop

                ' a resets to 0 for each item, so only the first of consecutive entries with the
                ' same intJnum calls the setter.
                If a <> JUGYO(i).intNKJH(u).intJnum Then
                    AIgogo.sJSetKakutei(i, u, k, J_Day, J_Hor) '授業スロットに授業をセット
                End If
                a = JUGYO(i).intNKJH(u).intJnum
                ' gintKOMA counts only entries whose intKnum equals their intJnum.
                If JUGYO(i).intNKJH(u).intKnum = JUGYO(i).intNKJH(u).intJnum Then
                    gintKOMA += 1
                End If
                Continue For
                '''''３クラスまでの強制の１時間目はここまで

L0:             If a <> JUGYO(i).intNKJH(u).intJnum Then
                    ' The normal setter also receives intKnum, and the slot may be 0,0 here.
                    AIgogo.sJSetTujyo(i, u, k, JUGYO(i).intDnum(u), JUGYO(i).intHnum(u), JUGYO(i).intNKJH(u).intKnum) '授業スロットに授業をセット
                End If
                a = JUGYO(i).intNKJH(u).intJnum
                If JUGYO(i).intNKJH(u).intKnum = JUGYO(i).intNKJH(u).intJnum Then
                    gintKOMA += 1
                    ' An entry counted in gintKOMA with no slot also adds to gintNOKORI.
                    If JUGYO(i).intDnum(u) = 0 And JUGYO(i).intHnum(u) = 0 Then gintNOKORI += 1
                End If
            Next u
        Next i
    End Sub
    ''' <summary>
    ''' Like SETAllJUGYOSub, but for items 1 to gintSJyugyo. An item is processed only if intCRLTMAX
    ''' &gt; 0 and no CRLT(1..intCRLTMAX) entry fails the key test.
    ''' </summary>
    Public Sub SETAllSJYUSub()
        Dim i, j, k, m, a, Day, Hor As Integer
        If gintSJyugyo <= 0 Then Exit Sub
        For i = 1 To gintSJyugyo
            Sentaku(i).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
            m = 0
            If Sentaku(i).intCRLTMAX > 0 Then
                For j = 1 To Sentaku(i).intCRLTMAX
                    ' Uses the same precedence as the JUGYO test, and one failing entry is enough
                    ' to skip the whole item.
                    If Sentaku(i).CRLT(j).intC = 0 Or Sentaku(i).CRLT(j).intR = 0 And gSPFlg2 = 0 Or Sentaku(i).CRLT(j).intL = 0 Or Sentaku(i).CRLT(j).intT = 0 And gSPFlg = 0 Then
                        m += 1 : Exit For
                    End If
                Next
                If m = 0 Then
                    If Sentaku(i).numMAX = 0 Then GoTo LOOP_J
                    a = 0

                    For j = 1 To Sentaku(i).numMAX
                        If Sentaku(i).intDnum(j) > 0 And Sentaku(i).intHnum(j) > 0 Then
                            Sentaku(i).iOPT(Sentaku(i).intDnum(j), Sentaku(i).intHnum(j)) = Sentaku(i).intNKJH(j).intHOPT
                        ElseIf Sentaku(i).intDnum(j) < 0 OrElse Sentaku(i).intHnum(j) < 0 Then
                            Sentaku(i).intDnum(j) = 0 : Sentaku(i).intHnum(j) = 0
                        End If
                        k = 0
                        ' m is reused as the loop counter. The skip test on m has already run, so
                        ' this does not affect it.
                        For m = 1 To Sentaku(i).numMAX
                            If Sentaku(i).intNKJH(j).intJnum = Sentaku(i).intNKJH(m).intJnum Then k += 1
                        Next m
                        Do
                            ' The threshold is 39 here. An entry without a slot loses 10 per turn,
                            ' so 55 becomes 45, then 35.
                            If Sentaku(i).intNKJH(j).intHOPT <= 39 Then GoTo L0
                            Day = Sentaku(i).intDnum(j)
                            Hor = Sentaku(i).intHnum(j)
                            If Day > 0 AndAlso Hor > 0 Then Exit Do
                            Sentaku(i).intNKJH(j).intHOPT -= 10S
                        Loop
                        If a <> Sentaku(i).intNKJH(j).intJnum Then

                            AIgogo.sJSetKakutei2(i, j, k, Day, Hor) '授業スロットに授業をセット

                        End If
                        a = Sentaku(i).intNKJH(j).intJnum
                        If Sentaku(i).intNKJH(j).intKnum = Sentaku(i).intNKJH(j).intJnum Then gintKOMA += 1

                        Continue For
                        '''''３クラスまでの強制の１時間目はここまで

L0:                     If Sentaku(i).intNKJH(j).intHOPT < 30 AndAlso Sentaku(i).intNKJH(j).intHOPT > 19 Then    '保護レベルが３０未満で２から３はレベル１：確定
                            Sentaku(i).intNKJH(j).intHOPT += 10S
                            Sentaku(i).intDnum(j) = 0
                            Sentaku(i).intHnum(j) = 0

                        ElseIf Sentaku(i).intNKJH(j).intHOPT < 20 AndAlso Sentaku(i).intNKJH(j).intHOPT > 9 Then     '保護レベル1を無効　2010.02.26
                            Sentaku(i).intNKJH(j).intHOPT += 20S
                            Sentaku(i).intDnum(j) = 0
                            Sentaku(i).intHnum(j) = 0

                        Else
                            ' Only levels of 9 or less, or 30 to 39, reach the normal setter.
                            If a <> Sentaku(i).intNKJH(j).intJnum Then

                                AIgogo.sJSetTujyo2(i, j, k, Sentaku(i).intDnum(j), Sentaku(i).intHnum(j)) '授業スロットに授業をセット

                            End If
                            a = Sentaku(i).intNKJH(j).intJnum
                            If Sentaku(i).intNKJH(j).intKnum = Sentaku(i).intNKJH(j).intJnum Then
                                gintKOMA += 1
                                If Sentaku(i).intDnum(j) = 0 And Sentaku(i).intHnum(j) = 0 Then gintNOKORI += 1
                            End If
                        End If
                    Next j
                End If
            End If
LOOP_J:     Continue For
        Next i
    End Sub
    ''' <summary>
    ''' Returns 1 if an open frmTenav3 has a positive IndexOfShitei equal to findbyindex and a
    ''' matching table. It returns 2 if both indexes are 0 and the table matches. The matching form
    ''' is brought to the front.
    ''' </summary>
    Public Function Find_frmTenav3(ByVal findbyindex As Integer, ByVal findbytblv() As TENAOSI.TenaTBL) As Integer
        Try
            If findbytblv Is Nothing OrElse findbytblv.Length = 0 Then Return 0
            If mdi2020.Instance.MdiChildren Is Nothing = False Then
                For Each frmc As Form In mdi2020.Instance.MdiChildren
                    If frmc.Name = "frmTenav3" Then
                        Dim newfrmc = CType(frmc, frmTenav3)
                        Dim booltblsame As Boolean = False
                        ' The tables match when their lengths are equal and each element of
                        ' findbytblv is found in Tenav3tblVI by Contains.
                        If findbytblv IsNot Nothing AndAlso newfrmc.Tenav3tblVI IsNot Nothing AndAlso findbytblv.Length = newfrmc.Tenav3tblVI.Length Then
                            booltblsame = Array.TrueForAll(findbytblv, Function(x) newfrmc.Tenav3tblVI.Contains(x))
                        End If
                        If (newfrmc.IndexOfShitei > 0 AndAlso findbyindex = newfrmc.IndexOfShitei) AndAlso booltblsame = True Then
                            newfrmc.BringToFront()
                            Return 1
                        ElseIf (findbyindex = 0 AndAlso newfrmc.IndexOfShitei = 0) AndAlso booltblsame = True Then
                            newfrmc.BringToFront()
                            Return 2
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        ' Covers a null or empty table, no match, a negative index and any exception swallowed
        ' above.
        Return 0
    End Function
    ''' <summary>アクティブなフォームを再描画指令</summary>
    Public Sub sfrmPaintALL()
        ' Skips disposed or hidden children, and passes each remaining one to FrmTHREAD.
        For Each fr In mdi2020.Instance.MdiChildren
            If fr.IsDisposed = False AndAlso fr.Visible Then
                FrmTHREAD(fr)
            End If
        Next
        ' Forces a full garbage collection after each call, which adds a cost.
        System.GC.Collect()
    End Sub
    ''' <summary>アクティブなフォームを再描画指令</summary>
    Public Sub sfrmPaintSpecific(ByVal target As Form)
        ' Matches by reference, so only the exact form instance is passed on.
        For Each fr In mdi2020.Instance.MdiChildren
            If fr Is target Then
                FrmTHREAD(fr)
            End If
        Next
        System.GC.Collect()
    End Sub
    ''' <summary>アクティブなフォームを再描画指令</summary>
    Public Sub sfrmPaintByType(ByVal target As Type)
        Try

            For Each fr As Form In mdi2020.Instance.MdiChildren
                ' Exact type equality, so forms of a derived type are not matched. Exceptions are
                ' swallowed, and this method does not collect garbage.
                If fr.GetType() = target Then
                    FrmTHREAD(fr)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Module
