' Shared helpers for the MDI main window and its child forms. One pair of routines repaints or
' enables and disables every open child except the caller, each guarded by a module-level busy
' flag. Another repaints only the child views tied to one timetable entry. The combo-box fillers
' build item lists from the global Teach, Lesson, Class_Renamed and Room record arrays, counted by
' gintTeach, gintLesson, gintClass and gintRoom and indexed from 1, or from fixed label lists. Two
' small utilities pad text to a full-width string and rebuild a class's teacher list from teacher
' room assignments.
Option Strict Off
Option Explicit On
Partial Module MainAndSub
    ''' <summary>
    ''' Re-entry guard for sfrmPaintALLnMe: while it is True, a nested call made from inside the
    ''' repaint loop returns at once instead of starting a second pass.
    ''' </summary>
    Private PaintAllBusyFlag As Boolean
    ''' <summary>
    ''' Re-entry guard for sfrmEnableALLnMe, used the same way as PaintAllBusyFlag.
    ''' </summary>
    Private EnableAllBusyFlag As Boolean

    ''' <summary>
    ''' Runs sJSSETALL(True) once, then calls FrmTHREAD for every open MDI child except Meform and
    ''' disposed forms. Forms are matched by Name, so any other child sharing Meform's name is
    ''' skipped too. Meform is brought to the front afterwards unless nobring is True.
    ''' </summary>
    Public Sub sfrmPaintALLnMe(ByRef Meform As System.Windows.Forms.Form, Optional ByVal nobring As Boolean = False)

        If PaintAllBusyFlag = True Then Exit Sub

        On Error GoTo 0
        PaintAllBusyFlag = True


        sJSSETALL(True)
        For Each frm As Form In mdi2020.Instance.MdiChildren
            If frm.Name <> Meform.Name And frm.IsDisposed = False Then
                FrmTHREAD(frm)
            End If
        Next
        PaintAllBusyFlag = False
        If nobring = False Then Meform.BringToFront()

    End Sub

    ''' <summary>
    ''' Sets Enabled to BTorF on every MDI child whose Name differs from Meform's, leaving Meform
    ''' itself untouched, then brings Meform to the front.
    ''' </summary>
    Public Sub sfrmEnableALLnMe(ByRef Meform As System.Windows.Forms.Form, ByRef BTorF As Boolean)
        If EnableAllBusyFlag = True Then Exit Sub
        EnableAllBusyFlag = True

        For Each frm As Form In mdi2020.Instance.MdiChildren
            If frm.Name <> Meform.Name Then
                frm.Enabled = BTorF
            End If
        Next
        Meform.BringToFront()

        EnableAllBusyFlag = False

    End Sub

    ''' <summary>
    ''' Repaints the open child views affected by jyuCRLT, but only if some slot i in 1..numMAX has
    ''' both intDnum(i) and intHnum(i) above zero. The single-view forms repaint only when the
    ''' number in their label matches the class, room, lesson or teacher of jyuCRLT.CRLT(0). The two
    ''' JA forms repaint whenever they are open.
    ''' </summary>
    Public Sub sfrmPaintCRLT(ByRef jyuCRLT As TblAllJYUGYO)
        ' Declared as Object so the late binding allowed by Option Strict Off can reach each
        ' form's own label controls and paint methods.
        Dim frm1 As Object
        Dim i As Integer

        If jyuCRLT.numMAX <= 0 Then Exit Sub

        Dim b As Integer = 0
        For i = 1 To jyuCRLT.numMAX
            If jyuCRLT.intDnum(i) > 0 And jyuCRLT.intHnum(i) > 0 Then
                b = 1
                Exit For
            End If
        Next

        If b = 1 Then
            For Each frm1 In mdi2020.Instance.MdiChildren
                If frm1.Name = "frmClassS" Then
                    ' Val reads the leading number of the label text, so a label reading "3"
                    ' matches intC = 3 and non-numeric text gives 0.
                    If Val(frm1.lblClass.Text) = jyuCRLT.CRLT(0).intC Then frm1.frmClassS_Paint(frm1)
                ElseIf frm1.Name = "frmClassJS" Then
                    If Val(frm1.lblClass.Text) = jyuCRLT.CRLT(0).intC Then frm1.frmClassJS_Paint(frm1)
                ElseIf frm1.Name = "frmClassJA" Then
                    frm1.frmClassJA_Paint(frm1)
                ElseIf frm1.Name = "frmRoomS" Then
                    If Val(frm1.lblRoom.Text) = jyuCRLT.CRLT(0).intR Then frm1.frmRoomS_Paint(frm1)
                ElseIf frm1.Name = "frmLessonS" Then
                    If Val(frm1.lblLesson.Text) = jyuCRLT.CRLT(0).intL Then frm1.frmLessonS_Paint(frm1)
                ElseIf frm1.Name = "frmTeachS" Then
                    If Val(frm1.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then frm1.frmTeachS_Paint(frm1)
                ElseIf frm1.Name = "frmTeachJS" Then
                    If Val(frm1.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then frm1.frmTeachJS_Paint(frm1)
                ElseIf frm1.Name = "frmTeachJA" Then
                    frm1.frmTeachJA_Paint(frm1)

                End If
            Next frm1
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds comb1 as a blank entry at index 0 followed by the distinct trimmed strZoku2 values
    ''' of the teacher records, in first-seen order, and selects the last value added. For records
    ''' "A", "B", "A", "" the items become "", "A", "B", and index 2 is selected.
    ''' </summary>
    Public Sub sComb1Set(ByRef comb1 As ComboBox, ByVal strA As String)

        Dim BS As Boolean
        Dim isaved As Integer
        Dim i As Integer
        Dim iRec As Integer
        Dim frm As System.Windows.Forms.Form
        frm = comb1.FindForm

        '初期設定
        BS = comb1.Enabled
        ' The Enabled state is saved so it can be put back when filling ends, on the early exit as
        ' well.
        If BS = True Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        isaved = 0


        If gintTeach <= 0 Then
            comb1.Enabled = BS
            Exit Sub
        End If
        'コンボに登録
        Dim ctl As System.Windows.Forms.Control
        For iRec = 1 To gintTeach
            ' The first record's value goes in at index 1 even when it is blank, so isaved is at
            ' least 1 once any record exists.
            If iRec = 1 Then
                comb1.Items.Insert(1, Trim(Teach(iRec).strZoku2))
                isaved = 1
            Else
                If Trim(Teach(iRec).strZoku2) <> "" Then
                    ' Linear search over the values already collected; the loop ends with i =
                    ' isaved + 1 only when no match was found, which is what the test below relies
                    ' on.
                    For i = 1 To isaved
                        If Trim(Teach(iRec).strZoku2) = comb1.Items(i).ToString Then Exit For
                    Next
                    If i > isaved Then
                        isaved = isaved + 1
                        comb1.Items.Insert(isaved, Trim(Teach(iRec).strZoku2))
                    End If
                End If
            End If

        Next

        ' Only the form's direct Controls are searched for the control named ToolTip1; controls
        ' inside nested containers are not reached. isaved = 1 means just one distinct value was
        ' collected.
        For Each ctl In frm.Controls
            If ctl.Name = "ToolTip1" Then
                If isaved = 1 Then
                    ctl.Text = "科コメントの登録がありませんでした"
                Else
                    ctl.Text = "登録されている科コメントにチェックをつけます"
                End If
            End If
        Next ctl

        comb1.SelectedIndex = isaved
        ' Enabled is only switched back on if it was on at the start; a combo that began disabled
        ' was never changed.
        If BS <> False Then comb1.Enabled = BS

    End Sub
    ''' <summary>
    ''' Same procedure as sComb1Set, but it draws the distinct strZoku2 values from the Lesson
    ''' records counted by gintLesson.
    ''' </summary>
    Public Sub sComb1LSNSet(ByRef comb1 As ComboBox, ByVal strA As String)

        Dim BS As Boolean
        Dim isaved As Integer
        Dim i As Integer
        Dim iRec As Integer
        Dim frm As System.Windows.Forms.Form
        frm = comb1.FindForm

        '初期設定
        BS = comb1.Enabled
        If BS = True Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        isaved = 0


        If gintLesson <= 0 Then
            comb1.Enabled = BS
            Exit Sub
        End If
        'コンボに登録
        Dim ctl As System.Windows.Forms.Control
        For iRec = 1 To gintLesson
            If iRec = 1 Then
                comb1.Items.Insert(1, Trim(Lesson(iRec).strZoku2))
                isaved = 1
            Else
                If Trim(Lesson(iRec).strZoku2) <> "" Then
                    For i = 1 To isaved
                        If Trim(Lesson(iRec).strZoku2) = comb1.Items(i).ToString Then Exit For
                    Next
                    If i > isaved Then
                        isaved = isaved + 1
                        comb1.Items.Insert(isaved, Trim(Lesson(iRec).strZoku2))
                    End If
                End If
            End If

        Next

        For Each ctl In frm.Controls
            If ctl.Name = "ToolTip1" Then
                If isaved = 1 Then
                    ctl.Text = "科コメントの登録がありませんでした"
                Else
                    ctl.Text = "登録されている科コメントにチェックをつけます"
                End If
            End If
        Next ctl

        comb1.SelectedIndex = isaved
        If BS <> False Then comb1.Enabled = BS

    End Sub
    ''' <summary>
    ''' Fills comb2 with record names: type 0 gives teachers, 1 gives classes and 2 gives rooms. Any
    ''' other type leaves the list empty. The index is applied only while it is below the item
    ''' count, and -1 clears the selection.
    ''' </summary>
    Public Sub SCombSetTCR(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal type As Integer, ByVal indexofitem As Integer)
        comb2.Items.Clear()
        Select Case type
            Case 0
                Dim i As Integer
                For i = 1 To gintTeach
                    comb2.Items.Add(Teach(i).strName)
                Next
            Case 1
                Dim i As Integer
                For i = 1 To gintClass
                    comb2.Items.Add(Class_Renamed(i).strName)
                Next
            Case 2
                Dim i As Integer
                For i = 1 To gintRoom
                    comb2.Items.Add(Room(i).strName)
                Next
        End Select
        If comb2.Items.Count > indexofitem Then
            comb2.SelectedIndex = indexofitem
        End If
    End Sub
    ''' <summary>
    ''' Lists each non-empty entry of gstrDay, then selects strA only if it is exactly one of those
    ''' items. Otherwise the cleared list keeps no selection.
    ''' </summary>
    Public Sub SCombSetDays(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal strA As String)
        comb2.Items.Clear()
        For Each dayName As String In gstrDay
            If Not dayName Is Nothing AndAlso dayName <> "" Then comb2.Items.Add(dayName)
        Next
        If (Not strA Is Nothing) AndAlso (comb2.Items.Contains(strA)) = True Then comb2.SelectedItem = strA
    End Sub
    ''' <summary>
    ''' Fills a fixed list of nineteen labels after a blank entry. Selection goes by position: an
    ''' exact match of strA selects that label, and Nothing or "" selects the blank at index 0. Any
    ''' other text falls back to iSlc, which stays 1 when nothing matched.
    ''' </summary>
    Public Sub sComb2Set(ByRef comb2 As ComboBox, ByVal strA As String)

        Dim BS As Boolean
        BS = comb2.Enabled


        If BS = True Then comb2.Enabled = False

        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        Dim iSlc As Integer = 1
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then iSlc = 1
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then iSlc = 2
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then iSlc = 3
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then iSlc = 4
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then iSlc = 5
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then iSlc = 6
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then iSlc = 7
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then iSlc = 8
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then iSlc = 9
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then iSlc = 10
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then iSlc = 11
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then iSlc = 12
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then iSlc = 13
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then iSlc = 14
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then iSlc = 15
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then iSlc = 16
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then iSlc = 17
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then iSlc = 18
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then iSlc = 19
        ' With Option Strict Off, a Nothing string compares equal to "", so this turns Nothing
        ' into "". IndexOf then finds the blank item at index 0.
        If strA = Nothing Then strA = ""
        Try
            If comb2.Items.Count > 0 AndAlso Not comb2.Items.IndexOf(strA) < 0 Then
                comb2.SelectedIndex = comb2.Items.IndexOf(strA)
            Else
                comb2.SelectedIndex = iSlc
            End If
        Catch ex As Exception
            ' If setting the index throws, iSlc is tried once more, and a second failure is
            ' ignored so the caller still gets a filled list.
            Try
                comb2.SelectedIndex = iSlc
            Catch ex2 As Exception

            End Try
        End Try


        If BS <> False Then comb2.Enabled = BS


    End Sub
    ''' <summary>
    ''' Overload for a grid combo column: it loads the same blank entry and nineteen labels into the
    ''' column's Items so cells can pick them. The column itself has no selection to set.
    ''' </summary>
    Public Sub sComb2Set(ByRef comb2 As DataGridViewComboBoxColumn, ByVal strA As String)

        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        Dim iSlc As Integer = 16
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then iSlc = 1
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then iSlc = 2
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then iSlc = 3
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then iSlc = 4
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then iSlc = 5
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then iSlc = 6
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then iSlc = 7
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then iSlc = 8
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then iSlc = 9
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then iSlc = 10
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then iSlc = 11
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then iSlc = 12
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then iSlc = 13
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then iSlc = 14
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then iSlc = 15
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then iSlc = 16
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then iSlc = 17
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then iSlc = 18
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then iSlc = 19

        If strA <> "" And iSlc = 0 Then iSlc = 16


    End Sub
    ''' <summary>
    ''' Same pattern as sComb1Set, but it collects the distinct strZoku4 values of the teacher
    ''' records and writes its own pair of tooltip texts.
    ''' </summary>
    Public Sub sComb3Set(ByRef comb3 As ComboBox, ByVal strA As String)

        Dim BS As Boolean
        Dim isaved As Integer
        Dim i As Integer
        Dim iRec As Integer
        Dim frm As System.Windows.Forms.Form
        frm = comb3.FindForm
        '初期設定
        BS = comb3.Enabled
        If BS = True Then comb3.Enabled = False
        comb3.Items.Clear()
        comb3.Items.Insert(0, "")
        isaved = 0

        If gintTeach <= 0 Then
            comb3.Enabled = BS
            Exit Sub
        End If
        'コンボに登録
        Dim ctl As System.Windows.Forms.Control
        For iRec = 1 To gintTeach
            If iRec = 1 Then
                comb3.Items.Insert(1, Trim(Teach(iRec).strZoku4))
                isaved = 1
            Else
                If Trim(Teach(iRec).strZoku4) <> "" Then
                    For i = 1 To isaved
                        ' Items(i) is compared to the string directly through late binding, where
                        ' sComb1Set compares ToString.
                        If Trim(Teach(iRec).strZoku4) = comb3.Items(i) Then Exit For
                    Next
                    If i > isaved Then
                        isaved = isaved + 1
                        comb3.Items.Insert(isaved, Trim(Teach(iRec).strZoku4))
                    End If
                End If
            End If

        Next

        For Each ctl In frm.Controls
            If ctl.Name = "ToolTip1" Then
                If isaved = 1 Then
                    ctl.Text = "校務の登録がありませんでした"
                Else
                    ctl.Text = "登録されている校務にチェックをつけます"
                End If
            End If
        Next ctl

        comb3.SelectedIndex = isaved

        If BS <> False Then comb3.Enabled = BS

    End Sub

    Public Function fSTRNW(ByVal strAA As String, ByVal iNN As Integer) As String
        Dim strA As String

        strA = strAA & "　　　　　　　　　　　　　　　　　　　　　"
        strA = Left(strA, iNN)
        fSTRNW = StrConv(strA, VbStrConv.Wide)


    End Function
    ''' <summary>
    ''' Rebuilds Class_Renamed(CC).strZoku3 as the trimmed names of every teacher whose intRoom
    ''' equals CC, in record order and joined by "、". If teachers 3 and 7 have that room, it becomes
    ''' "Name3、Name7". If none match, it stays "".
    ''' </summary>
    Public Sub sTanninSet(ByRef CC As Integer)

        Dim i As Integer


        Class_Renamed(CC).strZoku3 = ""
        For i = 1 To gintTeach
            If Teach(i).intRoom = CC Then
                If Trim(Class_Renamed(CC).strZoku3) = "" Then
                    Class_Renamed(CC).strZoku3 = Trim(Teach(i).strName)
                Else
                    Class_Renamed(CC).strZoku3 = Trim(Class_Renamed(CC).strZoku3) & "、" & Trim(Teach(i).strName)
                End If
            End If
        Next

    End Sub
End Module
