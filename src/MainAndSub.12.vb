' Refreshes whichever open form object is passed in, picking the refresh steps by the form's Name.
' Nothing happens unless the form is visible. Option Strict Off allows the calls on a plain Object
' to be resolved at run time.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Partial Module MainAndSub
    ''' <summary>
    ''' Each member call is resolved at run time. If a form's Name matches no branch, it is left
    ''' unchanged. If a matched form lacks the member being called, the call throws at run time.
    ''' </summary>
    Public Sub FrmTHREAD(ByRef aobj As Object)

        If aobj.Visible = True Then
            ' Name tests compare exactly and are case-sensitive under the default binary compare,
            ' so "FrmAssistAI" and "frmJyugyo" must match their stored case.
            If "frmJyugyo" = aobj.Name Then
                ' The grid is rebuilt before painting, so the paint draws current data.
                aobj.grdJyu_ALL()
                aobj.frmJyugyo_Paint(aobj, True)

            ElseIf "frmTsuika" = aobj.Name Then
                aobj.frmTsuika_Paint()

            ElseIf "frmSJyugyo" = aobj.Name Then
                ' The order here is the selection change, then the grid rebuild, then the paint.
                aobj.SentakuCHG2()
                aobj.grdSJyu_ALL()
                aobj.frmSJyugyo_Paint(aobj)

            ElseIf aobj.Name = "frmClassA" Then
                aobj.frmClassA_Paint(aobj)

            ElseIf aobj.Name = "frmClassJA" Then
                aobj.frmClassJA_Paint(aobj)

            ElseIf aobj.Name = "frmClassJSA" Then
                aobj.frmClassJSA_Paint(aobj)

            ElseIf aobj.Name = "frmClassS" Then
                aobj.frmClassS_Paint(aobj)

            ElseIf aobj.Name = "frmClassT" Then
                aobj.frmClassT_Paint(aobj)

            ElseIf aobj.Name = "frmClassJS" Then
                aobj.frmClassJS_Paint(aobj)

            ElseIf aobj.Name = "frmRoomS" Then
                aobj.frmRoomS_Paint(aobj)

            ElseIf aobj.Name = "frmRoomA" Then
                aobj.frmRoomA_Paint(aobj)

            ElseIf aobj.Name = "frmRoomJA" Then
                aobj.frmRoomJA_Paint(aobj)

            ElseIf aobj.Name = "frmRoomJS" Then
                aobj.frmRoomJS_Paint(aobj)

            ElseIf aobj.Name = "frmLessonA" Then
                aobj.frmLessonA_Paint(aobj)

            ElseIf aobj.Name = "frmLessonJA" Then
                aobj.frmLessonJA_Paint(aobj)

            ElseIf aobj.Name = "frmLessonS" Then
                aobj.frmLessonS_Paint(aobj)

            ElseIf aobj.Name = "frmLessonJS" Then
                aobj.frmLessonJS_Paint(aobj)

            ElseIf aobj.Name = "frmTeachS" Then
                aobj.frmTeachS_Paint(aobj)

            ElseIf aobj.Name = "frmTeachJS" Then
                aobj.frmTeachJS_Paint(aobj)

            ElseIf aobj.Name = "frmTeachA" Then
                aobj.frmTeachA_Paint(aobj)

            ElseIf aobj.Name = "frmTeachKA" Then
                aobj.frmTeachKA_Paint(aobj)

            ElseIf aobj.Name = "frmTeachJA" Then
                aobj.frmTeachJA_Paint(aobj)

            ElseIf aobj.Name = "frmNOKORI" Then
                ' This form has no paint call. Its double-click handler is invoked directly, with
                ' the form as sender and a new empty EventArgs.
                aobj.frmNOKORI_DoubleClick(aobj, New System.EventArgs)

            ElseIf aobj.Name = "frmTenall2" Then
                ' All three frmTen forms run the same sequence: sNarabiSET, then ReDesigner, then
                ' their own paint.
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenall2_Paint(aobj)

            ElseIf aobj.Name = "frmTenav2" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenav2_Paint(aobj)

            ElseIf aobj.Name = "frmTenav3" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenav3_Paint(aobj)

            ElseIf aobj.Name = "frmTeianV" Then
                aobj.frmTeianV_Paint(aobj)

            ElseIf aobj.Name = "frmTestV" Then
                aobj.frmTestV_Paint(aobj)

            ElseIf aobj.Name = "frmSentakuA" Then
                aobj.frmSentakuA_Paint(aobj)

            ElseIf aobj.Name = "frmOption" Then
                ' LessonCHG and the Picture2 repaint run only while Picture2 is shown, but
                ' Redesign runs either way.
                If aobj.Picture2.Visible = True Then
                    aobj.LessonCHG()
                    aobj.Picture2_Paint(aobj.Picture2)
                End If
                aobj.Redesign()

            ElseIf aobj.Name = "FrmAssistAI" Then
                aobj.FrmAssistAI_Paint(aobj)

            ElseIf aobj.Name = "frmJyuSpecial" Then
                ' This form only reloads its data through DGVLoad and is not repainted here.
                aobj.DGVLoad()
            ElseIf aobj.Name = "FrmSJyuAdd" Then
                aobj.FrmSJyuAdd_Paint(aobj)
            End If
        End If

    End Sub
End Module
