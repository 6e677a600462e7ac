' Builds display names from the teacher, class, room and lesson entries of a block, removes
' duplicate flags, and saves or loads settings with GetSetting/SaveSetting under the "solvaNexT"
' application. fstrSSName, intLLgetin and intCCgetin all walk the same
' Sentaku(...).CRLT(1..intCRLTMAX) entries. They use an entry only when the character at position
' Jnum of its jFlg is "○". They then match the entry on teacher (intT), class (intC), room (intR)
' or lesson (intL). The option routines read and write one shared set of globals in an "OPTION"
' section whose name ends in gstrOptReg.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

	'---------------------------------------------------------------------
	'        p r i N m T - ２段目に名称を表示するためにsSSNameを作成
	'---------------------------------------------------------------------
	Function fstrSSName(ByRef SS As Integer, ByRef Jnum As Integer, ByRef TT As Integer, ByRef CC As Integer, ByRef RR As Integer) As String

		Dim i, j As Integer			'日チェック符号,先生コード,クラスコード,教室コード
		Dim strSSname, strwkName As String

		' The block's own trimmed name is the result whenever the early exit below is taken or no
		' entry matches, so callers get the block name back when nothing is found.
		fstrSSName = Trim(Sentaku(SS).strName)

		' gintSSName picks which lesson name is used (1 strName, 2 strName1, 3 strName2), and zero
		' or less turns the lookup off.
		If gintSSName <= 0 Or Jnum <= 0 Or (TT <= 0 And CC <= 0 And RR <= 0) Then Exit Function 'チェック対象がなければ戻る

		strSSname = ""
		For i = 1 To Sentaku(SS).intCRLTMAX
			' Only entries flagged "○" at column Jnum take part. Mid returns an empty string when
			' Jnum is past the end of jFlg, so such entries are skipped.
			If Mid(Sentaku(SS).CRLT(i).jFlg, Jnum, 1) = "○" Then
				' Only the first in-range criterion is used, tested as teacher, then class, then
				' room. If TT is valid, CC and RR are ignored even when they are also given.
				If TT > 0 And TT <= gintTeach Then
					If TT = Sentaku(SS).CRLT(i).intT Then
						j = Sentaku(SS).CRLT(i).intL
						Select Case gintSSName
							Case 1 : strwkName = Trim(Lesson(j).strName)
							Case 2 : strwkName = Trim(Lesson(j).strName1)
							Case 3 : strwkName = Trim(Lesson(j).strName2)
						End Select
						If strSSname = "" Then
							strSSname = strwkName
						Else
							' The duplicate test is a case-sensitive substring search, not a
							' whole-name match. With "数学" already collected, a later "数" is
							' dropped too. Distinct names are joined with "、", so "国語" then "数学"
							' gives "国語、数学".
							If InStr(1, strSSname, Trim(strwkName), CompareMethod.Binary) > 0 Then	'既にある場合

							Else
								strSSname = strSSname & "、" & strwkName
							End If
						End If
					End If
				ElseIf CC > 0 And CC <= gintClass Then
					If CC = Sentaku(SS).CRLT(i).intC Then
						j = Sentaku(SS).CRLT(i).intL
						Select Case gintSSName
							Case 1 : strwkName = Trim(Lesson(j).strName)
							Case 2 : strwkName = Trim(Lesson(j).strName1)
							Case 3 : strwkName = Trim(Lesson(j).strName2)
						End Select
						If strSSname = "" Then
							strSSname = strwkName
						Else
							If InStr(1, strSSname, Trim(strwkName), CompareMethod.Binary) > 0 Then	'既にある場合

							Else
								strSSname = strSSname & "、" & strwkName
							End If
						End If
					End If
				ElseIf RR > 0 And RR <= gintRoom Then
					If RR = Sentaku(SS).CRLT(i).intR Then
						j = Sentaku(SS).CRLT(i).intL
						Select Case gintSSName
							Case 1 : strwkName = Trim(Lesson(j).strName)
							Case 2 : strwkName = Trim(Lesson(j).strName1)
							Case 3 : strwkName = Trim(Lesson(j).strName2)
						End Select
						If strSSname = "" Then
							strSSname = strwkName
						Else
							If InStr(1, strSSname, Trim(strwkName), CompareMethod.Binary) > 0 Then	'既にある場合

							Else
								strSSname = strSSname & "、" & strwkName
							End If
						End If

					End If
				End If
			End If
		Next i

		' Collected lesson names replace the block name only when at least one entry matched.
		If strSSname <> "" Then fstrSSName = strSSname

	End Function

	'-------------------------------------------------------------------------------
	'        D B L c h e c k  :　多重チェック(中3-教科・3重　）iMYClass(10;4)
	'        中3は5の教科(2+3+３)、中2と小６は4教科
	'-------------------------------------------------------------------------------
	Sub sDBLCheck(ByRef intFlg As Object)
		' Any run-time error, such as an intFlg with fewer than five slots, makes execution
		' continue at the next statement instead of raising.
		On Error Resume Next

		Dim iCnt As Integer
		Dim iX, j As Integer
		iCnt = 0

		' Slots 1 to 4 hold codes, and slot 0 receives the count of distinct positive codes. The
		' first slot holding a value keeps it, and every other slot with the same value is set to
		' 0, so cleared slots are skipped on their own turn. Example: {?,5,3,5,3} → j=1 clears
		' slot 3, j=2 clears slot 4, and the result is {2,5,3,0,0}.
		For j = 1 To 4
			If intFlg(j) > 0 Then
				iCnt = iCnt + 1
				For iX = 1 To 4
					If iX <> j Then
						If intFlg(j) = intFlg(iX) Then
							intFlg(iX) = 0
						End If
					End If
				Next iX
			End If
		Next j
		' Slot 0 is written only when it differs, so afterwards it always equals the number of
		' distinct positive codes.
		If intFlg(0) <> iCnt Then intFlg(0) = iCnt

	End Sub

	'-----------------------------------------------------------------------------------------------
	'    sJIDLoad	'   sJIDSave	: Ratio-100%シート関係　I/O
	'	gintAtoBMAX
	'-----------------------------------------------------------------------------------------------
	Sub sJIDLoad()
		Dim i As Integer
		Dim atmp As String

		' The row count is read first. A missing key gives 0, so the loop does not run and the
		' table stays cleared. A stored value that is not a number makes CShort throw.
		gintAtoBMAX = CShort(GetSetting("solvaNexT", "OPTJID", "AtoBMAX", CStr(0)))
		' Clearing the whole array sets every element to Nothing, so rows above the newly loaded
		' count keep nothing from an earlier load.
		Array.Clear(gstrAtoB, 0, gstrAtoB.Length)
		For i = 1 To gintAtoBMAX
			atmp = Trim(CStr(i))
			' Row i reads key strA<i> into column 1 and strB<i> into column 2, so row 3 reads
			' strA3 and strB3. A missing key gives an empty string. gstrAtoB needs at least
			' gintAtoBMAX rows.
			gstrAtoB(i, 1) = GetSetting("solvaNexT", "OPTJID", "strA" & atmp, "")
			gstrAtoB(i, 2) = GetSetting("solvaNexT", "OPTJID", "strB" & atmp, "")
		Next i

	End Sub
	Sub sJIDSave()
		Dim i As Integer
		Dim atmp As String

		' The count is written before the rows so sJIDLoad knows how many pairs to read back. Keys
		' for rows above a smaller new count stay in the store but are never read.
		SaveSetting("solvaNexT", "OPTJID", "AtoBMAX", CStr(gintAtoBMAX))
		For i = 1 To gintAtoBMAX
			atmp = Trim(CStr(i))
			' A Nothing cell is skipped rather than written, so that key keeps whatever value it
			' already held.
			If gstrAtoB(i, 1) IsNot Nothing Then SaveSetting("solvaNexT", "OPTJID", "strA" & atmp, gstrAtoB(i, 1))
			If gstrAtoB(i, 2) IsNot Nothing Then SaveSetting("solvaNexT", "OPTJID", "strB" & atmp, gstrAtoB(i, 2))
		Next i

	End Sub

	'----------------------------------------------------------------------------
	'   intLLgetin,intCCgetin :    hOPT >= 30 でsentaku()を見る
	'	20160131
	'----------------------------------------------------------------------------
	Function intLLgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
		Dim i As Integer
		'***************************
		'*     取得教科コードを返す
		'***************************
		intLLgetin = 0

		' Below 30, JJ indexes JUGYO, and the lesson of its CRLT(0) entry is returned directly,
		' ignoring Jnum, CRLflg and iCRLNo. From 30 up, JJ indexes Sentaku and its entries are
		' searched. An out-of-range JJ leaves the result 0.
		If hOPT < 30 Then
			If JJ <= gintJyugyo And JJ > 0 Then
				intLLgetin = JUGYO(JJ).CRLT(0).intL
			End If
		Else
			If JJ <= gintSJyugyo And JJ > 0 Then
				For i = 1 To Sentaku(JJ).intCRLTMAX
					If Mid(Sentaku(JJ).CRLT(i).jFlg, Jnum, 1) = "○" Then
						' CRLflg names the field compared with iCRLNo: 1 is class, 2 is room and 4
						' is teacher, and any other value matches nothing. The first qualifying
						' entry in CRLT order wins. For example, CRLflg 4 with iCRLNo 7 returns
						' the intL of the first "○" entry whose intT is 7.
						Select Case CRLflg
							Case 1
								If Sentaku(JJ).CRLT(i).intC = iCRLNo Then
									intLLgetin = Sentaku(JJ).CRLT(i).intL
									Exit For
								End If

							Case 2
								If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
									intLLgetin = Sentaku(JJ).CRLT(i).intL
									Exit For
								End If

							Case 4
								If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
									intLLgetin = Sentaku(JJ).CRLT(i).intL
									Exit For
								End If

						End Select
					End If
				Next i
			End If

		End If

	End Function
	Function intCCgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
		Dim i As Integer
		'***************************
		'*     取得クラスコードを返す
		'***************************
		intCCgetin = 0

		' Same dispatch as intLLgetin, but yielding a class code: JUGYO(JJ).CRLT(0).intC when hOPT
		' is below 30.
		If hOPT < 30 Then
			If JJ <= gintJyugyo And JJ > 0 Then
				intCCgetin = JUGYO(JJ).CRLT(0).intC
			End If
		Else
			If JJ <= gintSJyugyo And JJ > 0 Then
				For i = 1 To Sentaku(JJ).intCRLTMAX
					If Mid(Sentaku(JJ).CRLT(i).jFlg, Jnum, 1) = "○" Then
						' Here CRLflg 2 matches room, 3 lesson and 4 teacher. Class (1) is not a
						' case, so it and any other value return 0.
						Select Case CRLflg
							Case 2
								If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
									intCCgetin = Sentaku(JJ).CRLT(i).intC
									Exit For
								End If

							Case 3
								If Sentaku(JJ).CRLT(i).intL = iCRLNo Then
									intCCgetin = Sentaku(JJ).CRLT(i).intC
									Exit For
								End If

							Case 4
								If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
									intCCgetin = Sentaku(JJ).CRLT(i).intC
									Exit For
								End If

						End Select
					End If
				Next i
			End If

		End If

	End Function

	'--------------------------------------------------------------------
	'   svar to registory
	'   globar variable to REG
	'--------------------------------------------------------------------
	Public Sub subSetOptReg()

		' Every value goes to "OPTION" plus gstrOptReg, so each suffix keeps its own option set.
		' subGetOptReg reads the same key names back from that section.
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "SIKO", CStr(gintSIKO))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "ONAJI", CStr(gintONAJI))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "ONAJIJS", CStr(gintONAJIJS))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "ONAJIJSEN", CStr(gintONAJIJSEN))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "ABC", CStr(gintABC))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "NOTNDM", CStr(gintNoTndm))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "NOOVHIRUYASUMI", CStr(GintNoOverHiruyasumi))

		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTMAX", CStr(gintOPTMAX))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTREN", CStr(gintOPTREN))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTRENBRK", CStr(gintOPTRENBRK))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPT1JKN", CStr(gintOPT1JKN))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPT1JKI", CStr(gintOPT1JKI))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTGOZEN", CStr(gintOPTGOZEN))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTTCLSREN", CStr(gintTCLSRen))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTYOKO", CStr(gintOPTYOKO))


		gintMASK.Initialize()
		' The mask is stored as the string fstriNMComp builds, and subGetOptReg reads it back
		' through fstriNMExpand, so the two must stay matched.
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTMASK", fstriNMComp(gintMASK))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTMASKT", CStr(gintTeachMASK))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "SMASK", CStr(gintSMASK))

		' These two settings are globals of the Printing module but are kept in this same section.
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OBIFLG", CStr(Printing.gintOBIFLG))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "NIDOBI", CStr(Printing.gintNIDOBI))

		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OSIDASI", CStr(gintOSIDASI))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OSIDASIR", CStr(gintOSIDASIRoom))

		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "TEIAN", CStr(gintTEIAN))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTCHOU", CStr(gintOPTCHO))
		SaveSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", CStr(gintTryLIMIT))

	End Sub

	Sub subGetOptReg()

		' Each read passes the current global as its default, so an absent key leaves the
		' in-memory value unchanged. A non-numeric stored value makes CShort throw.
		gintSIKO = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "SIKO", CStr(gintSIKO)))
		gintONAJI = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "ONAJI", CStr(gintONAJI)))
		gintONAJIJS = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "ONAJIJS", CStr(gintONAJIJS)))
		gintONAJIJSEN = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "ONAJIJSEN", CStr(gintONAJIJSEN)))
		GintNoOverHiruyasumi = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "NOOVHIRUYASUMI", CStr(GintNoOverHiruyasumi)))
		gintABC = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "ABC", CStr(gintABC)))
		gintNoTndm = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "NOTNDM", CStr(gintNoTndm)))

		gintOPTMAX = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTMAX", CStr(gintOPTMAX)))
		gintOPTREN = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTREN", CStr(gintOPTREN)))
		gintOPTRENBRK = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTRENBRK", CStr(gintOPTRENBRK)))
		gintOPT1JKN = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPT1JKN", CStr(gintOPT1JKN)))
		gintOPT1JKI = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPT1JKI", CStr(gintOPT1JKI)))
		gintOPTGOZEN = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTGOZEN", CStr(gintOPTGOZEN)))
		gintTCLSRen = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTTCLSREN", CStr(gintTCLSRen)))
		gintOPTYOKO = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTYOKO", CStr(gintOPTYOKO)))

		' The mask does not default to the current value: a missing key is expanded from "0".
		gintMASK = fstriNMExpand(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTMASK", "0"))
		gintTeachMASK = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTMASKT", CStr(gintTeachMASK)))
		gintSMASK = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "SMASK", CStr(gintSMASK)))

		Printing.gintOBIFLG = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OBIFLG", CStr(Printing.gintOBIFLG)))
		Printing.gintNIDOBI = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "NIDOBI", CStr(Printing.gintNIDOBI)))
		gintOSIDASI = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OSIDASI", CStr(gintOSIDASI)))
		' Unlike its neighbours, OSIDASIR falls back to 1 rather than to the current
		' gintOSIDASIRoom.
		gintOSIDASIRoom = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OSIDASIR", CStr(1)))

		gintTEIAN = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "TEIAN", CStr(gintTEIAN)))

		gintOPTCHO = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTCHOU", CStr(gintOPTCHO)))
		gintTryLIMIT = CShort(GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", CStr(gintTryLIMIT)))
		gstrOptionSettei = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "SetteiName", "")

		'   公開-標準は OPTION に残しておく
		SaveSetting("solvaNexT", "OPTION", "SIKO", CStr(gintSIKO))
		' The plain section is overwritten with the values just loaded each time this runs.
		' NOTNDM, NOOVHIRUYASUMI and SetteiName are not copied there.
		SaveSetting("solvaNexT", "OPTION", "ONAJI", CStr(gintONAJI))
		SaveSetting("solvaNexT", "OPTION", "ONAJIJS", CStr(gintONAJIJS))
		SaveSetting("solvaNexT", "OPTION", "ONAJIJSEN", CStr(gintONAJIJSEN))
		SaveSetting("solvaNexT", "OPTION", "ABC", CStr(gintABC))
		SaveSetting("solvaNexT", "OPTION", "OPTMAX", CStr(gintOPTMAX))
		SaveSetting("solvaNexT", "OPTION", "OPTREN", CStr(gintOPTREN))
		SaveSetting("solvaNexT", "OPTION", "OPTRENBRK", CStr(gintOPTRENBRK))
		SaveSetting("solvaNexT", "OPTION", "OPT1JKN", CStr(gintOPT1JKN))
		SaveSetting("solvaNexT", "OPTION", "OPT1JKI", CStr(gintOPT1JKI))
		SaveSetting("solvaNexT", "OPTION", "OPTGOZEN", CStr(gintOPTGOZEN))
		SaveSetting("solvaNexT", "OPTION", "OPTTCLSREN", CStr(gintTCLSRen))
		SaveSetting("solvaNexT", "OPTION", "OPTYOKO", CStr(gintOPTYOKO))

		SaveSetting("solvaNexT", "OPTION", "OPTMASK", fstriNMComp(gintMASK))
		SaveSetting("solvaNexT", "OPTION", "OPTMASKT", CStr(gintTeachMASK))

		SaveSetting("solvaNexT", "OPTION", "SMASK", CStr(gintSMASK))
		SaveSetting("solvaNexT", "OPTION", "OBIFLG", CStr(Printing.gintOBIFLG))
		SaveSetting("solvaNexT", "OPTION", "NIDOBI", CStr(Printing.gintNIDOBI))

		SaveSetting("solvaNexT", "OPTION", "OSIDASI", CStr(gintOSIDASI))
		' This copies the value loaded above, which is 1 when the suffixed section had no OSIDASIR
		' key.
		SaveSetting("solvaNexT", "OPTION", "OSIDASIR", CStr(gintOSIDASIRoom))
		SaveSetting("solvaNexT", "OPTION", "TEIAN", CStr(gintTEIAN))
		SaveSetting("solvaNexT", "OPTION", "OPTCHOU", CStr(gintOPTCHO))
		SaveSetting("solvaNexT", "OPTION", "OPTTRYLIMIT", CStr(gintTryLIMIT))
	End Sub


End Module
