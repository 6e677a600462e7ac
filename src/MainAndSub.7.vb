' Provides module helpers for these tasks: splitting a path, turning 96-character option strings
' into a 12 by 8 grid of codes, counting placed and unplaced periods, copying and deleting
' classes, removing or clearing JUGYO and Sentaku entries tied to slot numbers, and renumbering
' classes, rooms and teachers. The three renumbering routines share one pattern. When BackFLG is 0
' they first record undo snapshots through ItteModosi. They then build TranTBL, which maps each
' old number to its new 1-based position, rewrite every reference through it, refresh the matching
' child windows and release the table. DELClass depends on this order: it shifts the class tables
' down, calls ReNumClass so references follow the new positions, then repaints.
Imports System.Drawing.Printing
Imports System.Threading.Thread
Imports System
Imports Microsoft.VisualBasic
Imports Define2

Partial Module MainAndSub


    ''' <summary>
    ''' Splits FullPath by moving characters one at a time from the end of strGetPath to the front
    ''' of strGetFile until a \, / or : ends the path or only two characters remain. For example
    ''' "C:\data\a.txt" gives "C:\data\" and "a.txt", and "x:b" gives "x:" and "b".
    ''' </summary>
    Public Sub SeparatePathAndFile(ByVal FullPath As String, Optional ByRef strGetPath As String = "", Optional ByRef strGetFile As String = "")
        Dim i As Integer

        strGetPath = FullPath
        strGetFile = ""

        Do While Len(strGetPath) > 2 And Right(strGetPath, 1) <> "\" And Right(strGetPath, 1) <> "/" And Right(strGetPath, 1) <> ":"
            strGetFile = Right(strGetPath, 1) & strGetFile
            strGetPath = Left(strGetPath, Len(strGetPath) - 1)
        Loop

        ' When no separator was reached, as with "abc.txt", which stops at "ab", the partial split
        ' is discarded. The path becomes the current directory with a trailing backslash and the
        ' file is all of FullPath trimmed; only this branch trims.
        If Right(strGetPath, 1) <> "\" And Right(strGetPath, 1) <> "/" And Right(strGetPath, 1) <> ":" Then
            strGetPath = CurDir()
            If Right(strGetPath, 1) <> "\" Then
                strGetPath = strGetPath & "\"
            End If
            strGetFile = Trim(FullPath)
        End If
    End Sub

    ''' <summary>
    ''' Reads sOPT as 96 positions that fill iOPT.iNM row by row, eight to a row. Position i goes to
    ''' row Int((i-1)/8)+1 and column ((i-1) Mod 8)+1, so position 9 lands at (2,1) and position 96
    ''' at (12,8).
    ''' </summary>
    Public Sub subiddOptSet(ByRef iOPT As NameTable, ByVal sOPT As String, ByVal FDflg As Integer)
        Dim K As Integer
        Dim i As Integer
        Dim sOPTKOU As String

        For i = 1 To 96
            K = Int((i - 1) / 8) + 1
            Dim m As Integer
            m = ((i - 1) Mod 8) + 1

            ' Mid$ returns "" past the end of a short string, so missing positions are set to 0
            ' just like "0" or a space.
            sOPTKOU = Mid$(sOPT, i, 1)

            Select Case sOPTKOU
                Case "0", " ", ""
                    iOPT.iNM(K, m) = 0
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    iOPT.iNM(K, m) = 1
                Case "K"
                    iOPT.iNM(K, m) = 90
                ' FDflg picks the code set. With 0, "F" and "S" become 1 like a digit; otherwise
                ' they get the distinct codes 50 and 52. "K" gives 90 either way.
                Case "F"
                    If FDflg = 0 Then
                        iOPT.iNM(K, m) = 1
                    Else
                        iOPT.iNM(K, m) = 50
                    End If
                Case "S"
                    If FDflg = 0 Then
                        iOPT.iNM(K, m) = 1
                    Else
                        iOPT.iNM(K, m) = 52
                    End If
                ' Any other character, including lower-case letters, leaves the cell's current
                ' value untouched.
                Case Else
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Uses the same 96-position, 12 by 8 layout as subiddOptSet but writes a plain array and
    ''' reacts only to "S". Every other cell keeps its value, so S marks can be laid over a grid
    ''' filled earlier.
    ''' </summary>
    Public Sub subiddOptSetS(ByRef iOPT(,) As Integer, ByVal sOPT As String, ByVal FDflg As Integer)
        Dim K As Integer
        Dim i As Integer
        Dim sOPTKOU As String

        For i = 1 To 96
            K = Int((i - 1) / 8) + 1
            Dim m As Integer
            m = ((i - 1) Mod 8) + 1

            sOPTKOU = Mid$(sOPT, i, 1)

            Select Case sOPTKOU
                Case "S"
                    If FDflg = 0 Then
                        iOPT(K, m) = 1
                    Else
                        iOPT(K, m) = 52
                    End If

                Case Else
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Recomputes gintKOMA, the periods counted over JUGYO and Sentaku, and gintNOKORI, those still
    ''' unplaced, from zero on each call.
    ''' </summary>
    Public Sub sCountKOMA()
        Dim i As Integer
        Dim k As Integer
        Dim NumKOMA As Integer

        Try


            ' The totals are reset before counting starts. An exception, which the empty Catch
            ' swallows, therefore leaves them holding only what was counted up to that point.
            gintKOMA = 0
            gintNOKORI = 0

            ' With no entries of either kind, both totals keep the zero just set.
            If gintJyugyo = 0 And gintSJyugyo = 0 Then Exit Sub
            For i = 1 To gintJyugyo
                NumKOMA = JUGYO(i).numMAX
                For k = 1 To NumKOMA
                    ' A period is counted only when intKnum equals intJnum. For lessons it is
                    ' unplaced when intDnum is 0; for selective lessons it is unplaced when
                    ' intHnum is 0 and the entry has at least one row (intCRLTMAX > 0).
                    If (JUGYO(i).intNKJH(k).intKnum = JUGYO(i).intNKJH(k).intJnum) Then
                        gintKOMA = gintKOMA + 1
                        If JUGYO(i).intDnum(k) = 0 Then
                            gintNOKORI = gintNOKORI + 1
                        End If
                    End If
                Next k
            Next i

            For i = 1 To gintSJyugyo
                For k = 1 To Sentaku(i).numMAX
                    If (Sentaku(i).intNKJH(k).intKnum = Sentaku(i).intNKJH(k).intJnum) Then
                        gintKOMA = gintKOMA + 1
                        If Sentaku(i).intHnum(k) = 0 Then
                            If Sentaku(i).intCRLTMAX > 0 Then
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If
                    End If
                Next k
            Next i

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the results of Clones for the class at popCINDEX in popClass and popInClass. It then
    ''' enables paste and cut, labels the insert item "挿入" and sets cutCFLG to 1.
    ''' </summary>
    Public Function CopyClass(RemoveSJ As Boolean) As Boolean
        mdi2020.Instance.popCPASTE.Enabled = True
        popClass = Class_Renamed(popCINDEX).Clones
        popInClass = InClass2020(popCINDEX).Clones

        mdi2020.Instance.popCCUT.Enabled = True
        mdi2020.Instance.popCINS.Text = "挿入"
        cutCFLG = 1
        If RemoveSJ Then

        End If
    End Function


    ''' <summary>
    ''' Works on a list copy of Sentaku so entries can be dropped while the loop still reads the
    ''' original array by index. Sentaku is replaced only after the loop, and AllSJ_PrepareAI then
    ''' runs on the result.
    ''' </summary>
    Public Sub SentakuEditAt(CRLT As ClassRoomSlot)
        Dim newSentaku As New List(Of Define2.TblAllJYUGYO)(Sentaku)
        Dim myJyugyo As Integer
        Dim i As Integer
        For i = 1 To gintSJyugyo
            ' The position is looked up on every pass because earlier removals shift later entries
            ' in the list. After entry 2 is dropped, original entry 4 sits at list index 3.
            myJyugyo = newSentaku.IndexOf(Sentaku(i))

            ' The rows are first removed from a copy. A result of -2 leaves the entry alone. -1
            ' reinitialises it. 0 records undo and drops it. A positive value records undo before
            ' the rows are removed from the entry itself.
            Select Case tJYUGYOClones(newSentaku(myJyugyo)).RemoveCRLT(CRLT)
                Case -2 ' doing nothing
                Case -1
                    Sentaku(i).Initialize()
                Case 0
                    ItteModosi.sItteS(i)
                    newSentaku.Remove(Sentaku(i))
                    ' The For bound was fixed when the loop began, so lowering the count here does
                    ' not cut the pass short; every original entry is still visited.
                    gintSJyugyo = gintSJyugyo - 1
                Case Is > 0
                    ItteModosi.sItteS(i)
                    newSentaku(myJyugyo).RemoveCRLT(CRLT)
            End Select
        Next
        Sentaku = newSentaku.ToArray
        AllSJ_PrepareAI()
    End Sub

    ''' <summary>
    ''' Removes each JUGYO entry whose slot 0 shares any non-zero intC, intL, intR or intT value
    ''' with CRLT; zero fields never match. For example, a CRLT with only intC = 3 set removes
    ''' exactly the entries whose intC is 3.
    ''' </summary>
    Public Sub JyugyoEditAt(ByVal CRLT As ClassRoomSlot)

        Dim mylJyugyo As New ArrayList(JUGYO)
        Dim myJyugyo As Integer
        Dim i As Integer

        If gintJyugyo > 0 Then
            ' One undo snapshot covers the whole table and is taken before any entry is removed.
            ItteModosi.sItteJ(0)
        End If

        For i = 1 To gintJyugyo
            ' IndexOf is repeated on every pass because earlier RemoveAt calls shift the list. The
            ' For bound stays at the starting count even as gintJyugyo shrinks.
            myJyugyo = mylJyugyo.IndexOf(JUGYO(i))
            If (JUGYO(i).CRLT(0).intC <> 0 AndAlso JUGYO(i).CRLT(0).intC = CRLT.intC) OrElse (JUGYO(i).CRLT(0).intL <> 0 AndAlso JUGYO(i).CRLT(0).intL = CRLT.intL) OrElse (JUGYO(i).CRLT(0).intR <> 0 AndAlso JUGYO(i).CRLT(0).intR = CRLT.intR) OrElse (JUGYO(i).CRLT(0).intT <> 0 AndAlso JUGYO(i).CRLT(0).intT = CRLT.intT) Then
                mylJyugyo.RemoveAt(myJyugyo)
                gintJyugyo = gintJyugyo - 1
            End If
        Next

        ' ToArray with the element type rebuilds a typed array from the ArrayList.
        JUGYO = mylJyugyo.ToArray(GetType(Define2.TblAllJYUGYO))
    End Sub
    ''' <summary>
    ''' Deletes the class at popCINDEX by shifting later classes down one slot, shrinking gintClass,
    ''' then renumbering and repainting. The edit counters and gintUpdateFlg are raised first.
    ''' </summary>
    Public Sub DELClass()
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1


        Dim i As Integer
        Dim wRomm As Integer
        If popCINDEX < gintClass Then

            ' The last picture box is hidden because the visible count drops by one whichever
            ' index is deleted.
            frmClassA.Instance.Picture1.Item(gintClass).Visible = False
            ' Example: with gintClass 5 and popCINDEX 2, classes 3, 4 and 5 move to slots 2, 3 and
            ' 4, and gintClass becomes 4. Each destination slot is recorded for undo before it is
            ' overwritten.
            For i = popCINDEX + 1 To gintClass


                ItteModosi.sItteC(i - 1)
                Class_Renamed(i - 1) = Class_Renamed(i).Clones
                InClass2020(i - 1) = InClass2020(i).Clones
            Next i
            ' The top slot is recorded too. It keeps its old contents but now lies beyond the
            ' count.
            ItteModosi.sItteC(gintClass)
            gintClass = gintClass - 1

        Else

            frmClassA.Instance.Picture1.Item(gintClass).Visible = False

            ItteModosi.sItteC(gintClass)
            gintClass = gintClass - 1
        End If


        mdi2020.Instance.popCCUT.Enabled = True
        mdi2020.Instance.popCINS.Text = "新規挿入"
        cutCFLG = 0

        ' When the current position points past the last class, the Command3_1 handler is invoked
        ' directly.
        If gcurPoint > gintClass Then

            frmClassA.Instance.Command3_Click(frmClassA.Instance._Command3_1, New System.EventArgs())
        End If
        ' ReNumClass runs after the shift so that class references and open windows follow the new
        ' positions. The deleted class's number matches no remaining class, so references to it
        ' become 0.
        ReNumClass(False)
        sfrmPaintALL()
        updateCJAJS()

    End Sub

    ''' <summary>
    ''' Clears the flagged kinds of number in slot 0 of every JUGYO, Sentaku and NOKORI entry, index
    ''' 0 included. It then resets the placement numbers whatever the flags are.
    ''' </summary>
    Public Sub ERASE_BY_CRLT(CReplace As Boolean, RReplace As Boolean, LReplace As Boolean, TReplace As Boolean)
        Dim Factor As ClassRoomSlot
        ' Each Factor field is 1 when its flag is False and 0 when it is True: Not False is True,
        ' CInt(True) is -1 and Abs gives 1, while CInt(False) is 0. Multiplying by it keeps a
        ' field whose flag is False and clears one whose flag is True.
        Factor.intC = Math.Abs(CInt(Not CReplace))
        Factor.intR = Math.Abs(CInt(Not RReplace))
        Factor.intL = Math.Abs(CInt(Not LReplace))
        Factor.intT = Math.Abs(CInt(Not TReplace))

        ' Every selective lesson, lesson and unplaced entry has the fields of its first slot
        ' multiplied by the same Factor.
        Sentaku = Array.ConvertAll(Of TblAllJYUGYO, TblAllJYUGYO)(Sentaku, Function(d As TblAllJYUGYO)
                                                                                d.CRLT(0).intC *= Factor.intC : d.CRLT(0).intR *= Factor.intR : d.CRLT(0).intL *= Factor.intL : d.CRLT(0).intT *= Factor.intT
                                                                                Return d
                                                                            End Function)
        JUGYO = Array.ConvertAll(Of TblAllJYUGYO, TblAllJYUGYO)(JUGYO, Function(d As TblAllJYUGYO)
                                                                          d.CRLT(0).intC *= Factor.intC : d.CRLT(0).intR *= Factor.intR : d.CRLT(0).intL *= Factor.intL : d.CRLT(0).intT *= Factor.intT
                                                                          Return d
                                                                      End Function)
        NOKORI = Array.ConvertAll(Of tblNOKORI, tblNOKORI)(NOKORI, Function(d As tblNOKORI)
                                                                      d.CRLT.intC *= Factor.intC : d.CRLT.intR *= Factor.intR : d.CRLT.intL *= Factor.intL : d.CRLT.intT *= Factor.intT
                                                                      Return d
                                                                  End Function)

        ' intDnum and intHnum are zeroed for every period, so sCountKOMA will afterwards count
        ' each JUGYO period it counts as unplaced.
        If gintJyugyo > 0 Then
            For i As Integer = 1 To gintJyugyo
                If JUGYO(i).numMAX = 0 Then
                    Continue For
                End If
                For k As Integer = 1 To JUGYO(i).numMAX
                    JUGYO(i).intDnum(k) = 0

                    JUGYO(i).intHnum(k) = 0
                Next
            Next
        End If

        If gintSJyugyo > 0 Then
            For i As Integer = 1 To gintSJyugyo
                ' Sentaku entries with no slot rows (intCRLTMAX 0) keep their placement numbers.
                If Sentaku(i).intCRLTMAX > 0 Then
                    For k As Integer = 1 To Sentaku(i).numMAX
                        Sentaku(i).intDnum(k) = 0

                        Sentaku(i).intHnum(k) = 0
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Renumbers classes 1 to gintClass in table order and rewrites class references through
    ''' TranTBL. Passing True for forbidsetall skips the closing sJSSETALL calls.
    ''' </summary>
    Public Sub ReNumClass(Optional forbidsetall As Boolean = False)
        Dim i As Integer
        Dim j As Integer
        Dim storeval As Integer
        storeval = gintDAME
        ' gintDAME is held at 1 for the whole routine and restored from storeval at the end.
        gintDAME = 1

        ' Snapshots are recorded only when BackFLG is 0, and an empty table is skipped.
        If BackFLG = 0 Then
            ItteModosi.sItteC(0)


            If gintJyugyo > 0 Then
                ItteModosi.sItteJ(0)
            End If
            If gintSJyugyo > 0 Then
                ItteModosi.sItteS(0)
            End If


            If gintTeach > 0 Then
                ItteModosi.sItteT(0)
            End If
        End If


        ' ReDim fills the table with zeros, so a reference to a number that belongs to no current
        ' class, including 0, maps to 0. For example, numbers 3, 5 and 7 at positions 1 to 3 give
        ' TranTBL(3)=1, TranTBL(5)=2 and TranTBL(7)=3, while a reference to 4 ends as 0.
        ReDim TranTBL(gintClass + 1)
        Dim myForm As Object
        For i = 1 To gintClass
            ' The table grows when an old number is larger than its top index, so the index below
            ' stays in range and no earlier mapping is lost.
            If Class_Renamed(i).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Class_Renamed(i).intNum + 1)
            End If
            TranTBL(Class_Renamed(i).intNum) = i
            Class_Renamed(i).intNum = i
        Next

        If gintJyugyo > 0 Then
            For i = 1 To gintJyugyo
                ' JUGYO entries are rewritten only in slot 0; Sentaku entries are rewritten in
                ' slots 1 to intCRLTMAX.
                JUGYO(i).CRLT(0).intC = TranTBL(JUGYO(i).CRLT(0).intC)
            Next i
        End If

        If gintSJyugyo > 0 Then
            For i = 1 To gintSJyugyo
                For j = 1 To Sentaku(i).intCRLTMAX
                    Sentaku(i).CRLT(j).intC = TranTBL(Sentaku(i).CRLT(j).intC)
                Next j
            Next i
        End If


        If gintTeach > 0 Then
            For i = 1 To gintTeach
                ' A teacher's intRoom above the class count is cleared, with an undo record,
                ' before mapping, and the 0 then maps to 0.
                If Teach(i).intRoom > gintClass Then
                    ItteModosi.sItteT(i)

                    Teach(i).intRoom = 0

                End If

                Teach(i).intRoom = TranTBL(Teach(i).intRoom)
            Next i

        End If

        ' Open frmClassS windows show the old number in lblClass, which is replaced with the new
        ' one before the window is repainted. Their members are reached late-bound through Object.
        For Each myForm In mdi2020.Instance.MdiChildren
            If myForm.Name = "frmClassS" Then
                myForm.lblClass.Text = TranTBL(Val(myForm.lblClass.Text))
                myForm.frmClassS_Paint(myForm)
            End If
        Next

        ' The table is released once every reference has been translated.
        Erase TranTBL
        gintDAME = storeval

        If forbidsetall = False Then
            sJSSETALL(True)
            sJSSETALL(True)
        End If

    End Sub

    ''' <summary>
    ''' Renumbers rooms the same way ReNumClass renumbers classes. It rewrites room numbers in JUGYO
    ''' slot 0, in Sentaku slots, in classes and in Lesson entries.
    ''' </summary>
    Public Sub ReNumRoom(Optional forbidsetall As Boolean = False)
        Dim myForm As Object
        Dim i As Integer
        Dim j As Integer
        Dim storeval As Integer
        storeval = gintDAME
        gintDAME = 1

        If BackFLG = 0 Then

            ' Rooms, classes, Lesson, JUGYO and Sentaku are all recorded, since each holds room
            ' numbers rewritten below.
            ItteModosi.sItteR(0)

            If (gintClass > 0) Then
                ItteModosi.sItteC(0)
            End If


            If (gintLesson > 0) Then
                ItteModosi.sItteL(0)
            End If

            If (gintJyugyo > 0) Then
                ItteModosi.sItteJ(0)
            End If

            If (gintSJyugyo > 0) Then
                ItteModosi.sItteS(0)
            End If

        End If

        ReDim TranTBL(gintRoom + 1)
        For i = 1 To gintRoom
            If Room(i).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Room(i).intNum + 1)
            End If
            TranTBL(Room(i).intNum) = i
            Room(i).intNum = i

        Next

        If gintJyugyo > 0 Then
            For i = 1 To gintJyugyo
                JUGYO(i).CRLT(0).intR = TranTBL(JUGYO(i).CRLT(0).intR)
            Next i
        End If

        If gintSJyugyo > 0 Then
            For i = 1 To gintSJyugyo
                For j = 1 To Sentaku(i).intCRLTMAX
                    Sentaku(i).CRLT(j).intR = TranTBL(Sentaku(i).CRLT(j).intR)

                Next j
            Next i
        End If

        If gintClass > 0 Then
            For i = 1 To gintClass
                ' A class room number above the room count becomes 0. Others are mapped, so a
                ' number with no current room also ends as 0; the Lesson loop below follows the
                ' same rule.
                If Class_Renamed(i).intRoom > gintRoom Then
                    Class_Renamed(i).intRoom = 0
                Else
                    Class_Renamed(i).intRoom = TranTBL(Class_Renamed(i).intRoom)
                End If
            Next i
        End If

        If gintLesson > 0 Then
            For i = 1 To gintLesson
                If Lesson(i).intRoom > gintRoom Then
                    Lesson(i).intRoom = 0
                Else
                    Lesson(i).intRoom = TranTBL(Lesson(i).intRoom)
                End If
            Next i
        End If


        ' frmRoomS windows get the new number in lblRoom and are refreshed by calling their
        ' double-click handler.
        For Each myForm In mdi2020.Instance.MdiChildren
            If myForm.Name = "frmRoomS" Then
                myForm.lblRoom.Text = TranTBL(Val(myForm.lblRoom.Text))
                myForm.frmRoomS_DoubleClick(myForm, New System.EventArgs())
            End If
        Next

        Erase TranTBL
        gintDAME = storeval
        If forbidsetall = False Then
            sJSSETALL(True)
            sJSSETALL(True)
        End If
    End Sub

    ''' <summary>
    ''' Renumbers teachers like ReNumClass, rewriting teacher numbers in JUGYO slot 0 and Sentaku
    ''' slots. It has no forbidsetall option and always ends with the two sJSSETALL calls.
    ''' </summary>
    Public Sub ReNumTeach()
        Dim myForm As Object
        Dim i As Integer
        Dim j As Integer
        Dim storeval As Integer
        storeval = gintDAME
        gintDAME = 1

        If BackFLG = 0 Then
            ItteModosi.sItteT(0)
            If (gintJyugyo > 0) Then
                ItteModosi.sItteJ(0)
            End If
            If (gintSJyugyo > 0) Then
                ItteModosi.sItteS(0)
            End If

        End If

        ReDim TranTBL(gintTeach + 1)
        For i = 1 To gintTeach
            If Teach(i).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Teach(i).intNum + 1)
            End If
            TranTBL(Teach(i).intNum) = i
            Teach(i).intNum = i
        Next

        If gintJyugyo > 0 Then
            For i = 1 To gintJyugyo
                JUGYO(i).CRLT(0).intT = TranTBL(JUGYO(i).CRLT(0).intT)
            Next i
        End If

        If gintSJyugyo > 0 Then
            For i = 1 To gintSJyugyo
                For j = 1 To Sentaku(i).intCRLTMAX
                    Sentaku(i).CRLT(j).intT = TranTBL(Sentaku(i).CRLT(j).intT)
                Next j
            Next i
        End If

        ' frmTeachS windows get the new number in LblTeach and are refreshed through their
        ' double-click handler.
        For Each myForm In mdi2020.Instance.MdiChildren
            If myForm.Name = "frmTeachS" Then
                myForm.LblTeach.Text = TranTBL(Val(myForm.LblTeach.Text))
                myForm.frmTeachS_DoubleClick(myForm, New System.EventArgs())
            End If
        Next

        Erase TranTBL
        gintDAME = storeval
        sJSSETALL(True)
        sJSSETALL(True)

    End Sub

End Module
