' Manages the MDI application's help document, child windows and menus, and packs a
' two-dimensional integer table into a fixed text layout and back. The help routine looks for a
' running viewer through the process name it saved in GstrNameOfHelpP and the registry on an
' earlier launch, and starts the PDF afresh only when no such viewer shows it. The unload routines
' set the shared ForceCloseAll flag to True while they close forms and reset it afterwards, and
' the unload functions return the count of open forms less one. subMenuSET sets the menu items of
' mdi2020.Instance from gintModeFLG and, in mode 2, from the ItteModosi state. fstriNMComp and
' fstriNMExpand use the same gintDay and gintHour bounds, so both must run with equal values for
' the positions to line up.
Partial Module MainAndSub

	Public Sub subHELPOpen(ByVal iD As String)
		Try
			' The PDF is looked up under gstrAplPath; without it the routine returns before
			' checking for a running viewer or starting one.
			If System.IO.File.Exists(gstrAplPath & "\詳細ガイド.pdf") = False Then
				'ヘルプ用のファイルが見つからない時
				MsgBox("ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。")
				Exit Sub
			End If

			Dim myProcess() As Process
			Dim cnt As Integer
			' A process with the saved name whose main window title names the guide is brought to
			' the front instead of a second copy being opened; processes of that name showing
			' other documents are passed over.
			If GstrNameOfHelpP <> "" Then
				'すでに一度作成している時( 格納情報ありの時)
				myProcess = System.Diagnostics.Process.GetProcessesByName(GstrNameOfHelpP)
				For cnt = 0 To myProcess.Length - 1
					If myProcess(cnt).MainWindowTitle.Contains("詳細ガイド.pdf") = True Then
						AppActivate(myProcess(cnt).Id)
						Exit Sub
					End If
				Next
			End If

			PRCHelp = New Process
			PINFHelp = New ProcessStartInfo(gstrAplPath & "\詳細ガイド.pdf")
			PINFHelp.WindowStyle = ProcessWindowStyle.Normal
			PRCHelp.StartInfo = PINFHelp
			PRCHelp.Start() '起動

			' Reading ProcessName throws when no process is associated with PRCHelp or it has
			' already exited; this inner Try keeps that from reaching the outer handler, so the
			' help still counts as opened and only the name is not stored.
			Try
				'でもすぐに消えないよう保存してみる（実験）acrobatでは DEVで可能
				GstrNameOfHelpP = PRCHelp.ProcessName
				SaveSetting("solvaNexT", "USER", "NameOfHelp", GstrNameOfHelpP)
			Catch ex As Exception

			End Try

		Catch ex As Exception
			' Any failure in the lookup or the launch lands here, and PRCHelp is cleared so it
			' does not refer to a process that failed to start.
			PRCHelp = Nothing '開けなかった時
			MsgBox("ヘルプを開けませんでした。実行中にエラーが発生しました。")
		End Try
	End Sub

	''' <summary>
	''' Sets Enabled to inST on each MDI child except one named "mdi2020" and any disposed form,
	''' then returns the count of all open forms, not only MDI children, less one.
	''' </summary>
	Public Function subEnabledAll(ByRef inST As Boolean) As Integer
		'すべてのForm を 使用禁止にする。
		Dim Aform As Form
		For Each Aform In mdi2020.Instance.MdiChildren
			If Aform.Name <> "mdi2020" Then
				If Aform.IsDisposed = False Then
					Aform.Enabled = inST
				End If
			End If
		Next
		subEnabledAll = Application.OpenForms.Count - 1
	End Function

	Public Function subUNLoadAll() As Integer
		'Form をすべて unload する
		ForceCloseAll = True
		' Children are disabled first so they take no input while the closing runs; each is enabled
		' again just before it is closed, as a disabled form ignores Close.
		Array.ForEach(Of Form)(mdi2020.Instance.MdiChildren, Sub(Aform) Aform.Enabled = False)
' Application.OpenForms is live and Close removes the form from it, so after each close the scan
' restarts here instead of continuing a For Each over a changed collection.
Please_Again:
		For Each Aform As Form In Application.OpenForms
			If mdi2020.Instance Is Aform Then
			Else
				' Only visible forms are closed; hidden forms stay open and are still counted in
				' the returned value.
				If Aform.Visible = True Then
					Aform.Enabled = True
					Aform.Close()
					' DoEvents lets the close messages be processed before the collection is
					' scanned again.
					Application.DoEvents()
					GoTo Please_Again
				End If
			End If
		Next

		ForceCloseAll = False
		subUNLoadAll = Application.OpenForms.Count - 1
	End Function

	Public Function subUNLoadAllWithOutAI() As Integer
		'Form をすべて unload する
		On Error Resume Next

		ForceCloseAll = True
		' An exception from a Close inside the lambda comes back out of Array.ForEach, and On
		' Error Resume Next carries on at the next statement, so the remaining children are left
		' untouched while ForceCloseAll is still reset.
		Array.ForEach(Of Form)(mdi2020.Instance.MdiChildren,
			Sub(aobj)
				If aobj.Name <> "mdi2020" Then
					' When gintSINTYOK is 1, the child named frmTenall2 is kept open and restored
					' to a normal window; every other child is closed.
					If gintSINTYOK = 1 And aobj.Name = "frmTenall2" Then
						aobj.WindowState = FormWindowState.Normal
					Else
						aobj.Close()

					End If
				End If
			End Sub)
		ForceCloseAll = False
		Return Application.OpenForms.Count - 1

	End Function

	Public Sub subUNLoadSetteiTOnly()
		'Form のPrnSetT　のみunload する
		On Error Resume Next
		ForceCloseAll = True

		' Only the child that is the same object as PrnSetT.Instance is closed, and only if not
		' yet disposed; all other children stay open.
		Array.ForEach(Of Form)(mdi2020.Instance.MdiChildren,
				Sub(aobj)
					If mdi2020.Instance Is aobj Then
					Else
						If PrnSetT.Instance Is aobj Then
							If aobj.IsDisposed = False Then
								aobj.Close()
							End If
						End If
					End If

				End Sub)

		ForceCloseAll = False
		' Requests a full garbage collection straight after the close.
		GC.Collect()
	End Sub

	Public Function subUNLoadWithoutME(ByVal strMe As String) As Integer
		'Form をすべて unload する
		On Error Resume Next
		ForceCloseAll = True
		' With strMe Nothing every child is closed; otherwise each child whose Name equals strMe
		' stays open, e.g. "frmA" keeps every child named frmA and closes the rest.
		Array.ForEach(Of Form)(mdi2020.Instance.MdiChildren, Sub(aobj)
																 If Not aobj Is Nothing Then
																	 If strMe Is Nothing Then
																		 aobj.Close()
																	 Else
																		 If aobj.Name <> strMe Then
																			 aobj.Close()
																		 End If
																	 End If
																 End If
															 End Sub)
		ForceCloseAll = False
		GC.Collect()
		Return Application.OpenForms.Count - 1
	End Function


	Public Sub subMenuSET()
		' A failing assignment is skipped and the remaining menu settings still apply.
		On Error Resume Next

		' Only modes 0 to 3 are handled; any other value leaves every item as it was, and modes 0,
		' 1 and 3 do not touch menuItteModosi, menuIttecls or the check marks, so these keep their
		' last mode 2 state.
		Select Case gintModeFLG
			Case 0
				'まだ何も集計していない時の初期状態
				mdi2020.Instance.menuFile.Enabled = True
				mdi2020.Instance.menuShinki.Enabled = True
				mdi2020.Instance.menuOpen.Enabled = True
				mdi2020.Instance.menuSave.Enabled = False
				mdi2020.Instance.menuSaveAs.Enabled = False
				mdi2020.Instance.menuSaveAuto.Enabled = False
				mdi2020.Instance.menuInsatuS.Enabled = False
				mdi2020.Instance.menuTools.Enabled = False
				mdi2020.Instance.menuTEXTS.Enabled = False
				mdi2020.Instance.menuhtmlS.Enabled = False
				mdi2020.Instance.menuEnd.Enabled = True
				mdi2020.Instance.menuItte.Enabled = False
				mdi2020.Instance.menuSettei.Enabled = False
				mdi2020.Instance.menuITIRAN0.Enabled = False
				mdi2020.Instance.menuShiteiITIRAN.Enabled = False
				mdi2020.Instance.menuShiteiNo1.Enabled = False
				mdi2020.Instance.menuShiteiNo2.Enabled = False
				mdi2020.Instance.menuShiteiNo3.Enabled = False
				mdi2020.Instance.menuShiteiNo4.Enabled = False
				mdi2020.Instance.window.Enabled = False
				mdi2020.Instance.menuMake.Enabled = False
			Case 1
				' Differs from mode 0 in that menuFile is off and window is on.
				mdi2020.Instance.menuFile.Enabled = False
				mdi2020.Instance.menuShinki.Enabled = True
				mdi2020.Instance.menuOpen.Enabled = True
				mdi2020.Instance.menuSave.Enabled = False
				mdi2020.Instance.menuSaveAs.Enabled = False
				mdi2020.Instance.menuSaveAuto.Enabled = False
				mdi2020.Instance.menuTools.Enabled = False
				mdi2020.Instance.menuInsatuS.Enabled = False
				mdi2020.Instance.menuTEXTS.Enabled = False
				mdi2020.Instance.menuhtmlS.Enabled = False
				mdi2020.Instance.menuEnd.Enabled = True
				mdi2020.Instance.menuSettei.Enabled = False
				mdi2020.Instance.menuITIRAN0.Enabled = False
				mdi2020.Instance.menuShiteiITIRAN.Enabled = False
				mdi2020.Instance.menuShiteiNo1.Enabled = False
				mdi2020.Instance.menuShiteiNo2.Enabled = False
				mdi2020.Instance.menuShiteiNo3.Enabled = False
				mdi2020.Instance.menuShiteiNo4.Enabled = False

				mdi2020.Instance.window.Enabled = True

				mdi2020.Instance.menuItte.Enabled = False
				mdi2020.Instance.menuMake.Enabled = False

			Case 2
				'ファイルを開いた状態
				mdi2020.Instance.menuFile.Enabled = True
				mdi2020.Instance.menuShinki.Enabled = True
				mdi2020.Instance.menuOpen.Enabled = True
				mdi2020.Instance.menuSave.Enabled = True
				mdi2020.Instance.menuSaveAs.Enabled = True
				mdi2020.Instance.menuSaveAuto.Enabled = True
				mdi2020.Instance.menuInsatuS.Enabled = True
				mdi2020.Instance.menuTEXTS.Enabled = True
				mdi2020.Instance.menuTools.Enabled = True
				mdi2020.Instance.menuhtmlS.Enabled = True
				mdi2020.Instance.menuEnd.Enabled = True
				mdi2020.Instance.menuItte.Enabled = True
				' gintItteFLG 0 checks menuItteNot and disables menuItteModosi and menuIttecls; 2
				' checks menuItteLittle; any other value unchecks both. For non-zero values the
				' two items are enabled only when ItteCount > 0, e.g. 3 enables them and 0
				' disables them.
				If ItteModosi.gintItteFLG = 0 Then
					mdi2020.Instance.menuItteModosi.Enabled = False
					mdi2020.Instance.menuIttecls.Enabled = False
					mdi2020.Instance.menuItteLittle.Checked = False
					mdi2020.Instance.menuItteNot.Checked = True
				Else
					If ItteModosi.gintItteFLG = 2 Then
						mdi2020.Instance.menuItteLittle.Checked = True
						mdi2020.Instance.menuItteNot.Checked = False
						If ItteModosi.ItteCount > 0 Then
							mdi2020.Instance.menuItteModosi.Enabled = True
							mdi2020.Instance.menuIttecls.Enabled = True
						Else
							mdi2020.Instance.menuItteModosi.Enabled = False
							mdi2020.Instance.menuIttecls.Enabled = False
						End If
					Else
						mdi2020.Instance.menuItteLittle.Checked = False
						mdi2020.Instance.menuItteNot.Checked = False
						If ItteModosi.ItteCount > 0 Then
							mdi2020.Instance.menuItteModosi.Enabled = True
							mdi2020.Instance.menuIttecls.Enabled = True
						Else
							mdi2020.Instance.menuItteModosi.Enabled = False
							mdi2020.Instance.menuIttecls.Enabled = False
						End If
					End If
				End If
				' gintItteView 0 clears both checks, 1 checks menuItteView, 2 checks
				' menuItteViewAll, and any other value leaves both unchanged.
				If ItteModosi.gintItteView = 0 Then
					mdi2020.Instance.menuItteView.Checked = False
					mdi2020.Instance.menuItteViewAll.Checked = False
				Else
					If ItteModosi.gintItteView = 1 Then
						mdi2020.Instance.menuItteView.Checked = True
						mdi2020.Instance.menuItteViewAll.Checked = False
					Else
						If ItteModosi.gintItteView = 2 Then
							mdi2020.Instance.menuItteView.Checked = False
							mdi2020.Instance.menuItteViewAll.Checked = True
						End If
					End If
				End If
				mdi2020.Instance.menuSettei.Enabled = True
				mdi2020.Instance.menuITIRAN0.Enabled = True
				' In this routine these items are switched on only here. With fewer than 5 users they keep
				' their earlier state, and modes 0, 1 and 3 always turn them off.
				If gintUsers >= 5 Then mdi2020.Instance.menuShiteiITIRAN.Enabled = True
				If gintUsers >= 5 Then mdi2020.Instance.menuShiteiNo1.Enabled = True
				If gintUsers >= 5 Then mdi2020.Instance.menuShiteiNo2.Enabled = True
				If gintUsers >= 5 Then mdi2020.Instance.menuShiteiNo3.Enabled = True
				If gintUsers >= 5 Then mdi2020.Instance.menuShiteiNo4.Enabled = True
				mdi2020.Instance.window.Enabled = True
				mdi2020.Instance.menuMake.Enabled = True

			Case 3
				'ファイルを開いて保存しない状態　ここでは frmShizai のみ
				mdi2020.Instance.menuFile.Enabled = False
				mdi2020.Instance.menuShinki.Enabled = True
				mdi2020.Instance.menuOpen.Enabled = True
				mdi2020.Instance.menuSave.Enabled = True
				mdi2020.Instance.menuSaveAs.Enabled = True
				mdi2020.Instance.menuSaveAuto.Enabled = True
				mdi2020.Instance.menuInsatuS.Enabled = True
				mdi2020.Instance.menuTools.Enabled = False
				mdi2020.Instance.menuTEXTS.Enabled = True
				mdi2020.Instance.menuhtmlS.Enabled = True
				mdi2020.Instance.menuEnd.Enabled = True
				mdi2020.Instance.menuSettei.Enabled = False
				mdi2020.Instance.menuITIRAN0.Enabled = False
				mdi2020.Instance.menuShiteiITIRAN.Enabled = False
				mdi2020.Instance.menuShiteiNo1.Enabled = False
				mdi2020.Instance.menuShiteiNo2.Enabled = False
				mdi2020.Instance.menuShiteiNo3.Enabled = False
				mdi2020.Instance.menuShiteiNo4.Enabled = False
				mdi2020.Instance.menuItte.Enabled = False
				mdi2020.Instance.window.Enabled = False
				mdi2020.Instance.menuMake.Enabled = False

		End Select
	End Sub

	''' <summary>
	''' Layout: each row of two-digit values ends in "-", then "CJ" and row 0 columns 0 to 16 again.
	''' With gintDay=1 and gintHour=2 that is 7 + 7 + 36 = 50 characters. Values must be 0 to 99:
	''' 100 or -1 take three characters and shift everything fstriNMExpand reads after them. iNM
	''' needs at least 17 columns.
	''' </summary>
	Public Function fstriNMComp(ByRef InTBL As NameTable) As String
		Dim strA As String = ""
		Dim LWi As Integer
		Dim Lhi As Integer
		' Each value is padded to two digits by "{0:00}", e.g. with gintHour=1 a row holding 7 and
		' 12 becomes "0712-".
		For LWi = 0 To gintDay
			For Lhi = 0 To gintHour
				strA &= String.Format("{0:00}", InTBL.iNM(LWi, Lhi))
			Next
			strA &= "-"
		Next

		' This fixed 36-character tail is what fstriNMExpand reads from the end of the string, so
		' row 0 columns 0 to 16 come back whatever gintDay and gintHour were.
		strA &= "CJ"
		For Lhi = 0 To 16
			strA &= String.Format("{0:00}", InTBL.iNM(0, Lhi))
		Next
		fstriNMComp = strA
	End Function

	''' <summary>
	''' Same layout from a bare Integer array, whose second dimension must reach both gintHour and
	''' 16.
	''' </summary>
	Public Function fstriNMComp(ByRef InTBL(,) As Integer) As String
		Dim strA As String = ""
		Dim LWi As Integer
		Dim Lhi As Integer
		For LWi = 0 To gintDay
			For Lhi = 0 To gintHour
				strA &= String.Format("{0:00}", InTBL(LWi, Lhi))
			Next
			strA &= "-"
		Next

		strA &= "CJ"
		For Lhi = 0 To 16
			strA &= String.Format("{0:00}", InTBL(0, Lhi))
		Next
		fstriNMComp = strA
	End Function

	Public Function fstriNMExpand(ByVal inST As String) As NameTable
		' Cells the loops below do not reach keep whatever the NameTable(True) constructor put
		' there.
		fstriNMExpand = New NameTable(True)
		Try
			Dim LWi As Integer
			Dim Lhi As Integer
			' c is the 1-based Mid position; each cell advances it by 2 and each row by one more
			' to skip the "-". With gintDay=1 and gintHour=1, "0712-0305-" gives 07 at 1, 12 at 3,
			' skips 5, then 03 at 6 and 05 at 8.
			Dim c As Integer = 1
			Dim strA As String
			For LWi = 0 To gintDay
				For Lhi = 0 To gintHour
					fstriNMExpand.iNM(LWi, Lhi) = CInt(Val(Mid(inST, c, 2)))
					c += 2
				Next
				c += 1
			Next
			' 4 * 9 = 36 characters, "CJ" plus 17 two-digit values; if they do not start with
			' "CJ", row 0 keeps the values read from the body.
			strA = Right(inST, 4 * 9)

			If Left(strA, 2) = "CJ" Then
				' Position 3 is just after "CJ"; these values overwrite row 0 columns 0 to 16 from
				' the body, so the tail wins where the two differ.
				c = 3
				For Lhi = 0 To 16
					fstriNMExpand.iNM(0, Lhi) = CInt(Val(Mid(strA, c, 2)))
					c += 2
				Next
			End If

		Catch ex As Exception

		End Try

	End Function
End Module
