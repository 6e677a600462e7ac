' Loads the program's saved settings from the registry into module-level globals at startup, using
' GetSetting under the "solvaNexT" application key, and returns the result of LicRegCheck. Values
' are read first from the USER and base OPTION sections. A subset may then be overridden from a
' numbered profile section chosen by gstrOptReg. Some options are read only when gintUsers equals
' 5 and are forced to zero otherwise, which also shows or hides two menu items on
' mdi2020.Instance. Every read runs under On Error Resume Next.
Imports System.IO

Partial Module MainAndSub
    Public Function fiRegCheck() As Integer
        Dim i As Integer

        ' With Resume Next, a stored value that CShort cannot convert (non-numeric text, or
        ' something outside Short range such as 40000) raises an error that is skipped, so that
        ' global keeps whatever it held before this call rather than taking the default.
        On Error Resume Next

        ' The return value is captured first and left alone until the check near the end; the
        ' settings below do not depend on it.
        fiRegCheck = LicRegCheck()

        ' The default is passed as the Integer 1 rather than Str(1); GetSetting turns it into a
        ' string, so the effect is the same.
        gintItteFLG = CShort(GetSetting("solvaNexT", "USER", "ITTE", 1))
        gintItteView = CShort(GetSetting("solvaNexT", "OPTION", "ITTEVIEW", Str(0)))
        gintSaveAuto = CShort(GetSetting("solvaNexT", "OPTION", "SAVEAUTO", Str(3)))
        ' The fallback path is a fixed backup file name on the current user's desktop, built with
        ' Path.Combine.
        gstrSavePath = GetSetting("solvaNexT", "OPTION", "SAVEPATH", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "自動バックアップ.idex"))
        GIntSortTypeOfNokori = CShort(GetSetting("solvaNexT", "OPTION", "NOKORITYPE", Str(0)))
        gintSIKO = CShort(GetSetting("solvaNexT", "OPTION", "SIKO", Str(4)))
        gintABC = CShort(GetSetting("solvaNexT", "OPTION", "ABC", Str(0)))
        gintNoTndm = CShort(GetSetting("solvaNexT", "OPTION", "NOTNDM", Str(0)))
        GintNoOverHiruyasumi = CShort(GetSetting("solvaNexT", "OPTION", "NOOVHIRUYASUMI", Str(0)))
        gintONAJI = CShort(GetSetting("solvaNexT", "OPTION", "ONAJI", Str(1)))
        gintONAJIJS = CShort(GetSetting("solvaNexT", "OPTION", "ONAJIJS", Str(0)))
        gintONAJIJSEN = CShort(GetSetting("solvaNexT", "OPTION", "ONAJIJSEN", Str(0)))
        ' Negative defaults such as Str(-5) give "-5". Positive ones such as Str(3) give " 3" with
        ' a leading space, which CShort still accepts.
        gintOPTMAX = CShort(GetSetting("solvaNexT", "OPTION", "OPTMAX", Str(-5)))
        gintOPTREN = CShort(GetSetting("solvaNexT", "OPTION", "OPTREN", Str(-4)))
        gintOPTRENBRK = CShort(GetSetting("solvaNexT", "OPTION", "OPTRENBRK", Str(0)))
        gintOPTDBLV = CShort(GetSetting("solvaNexT", "OPTION", "OPTDBLV", Str(0)))
        gintOPTGOZEN = CShort(GetSetting("solvaNexT", "OPTION", "OPTGOZEN", Str(0)))
        gintOPTYOKO = CShort(GetSetting("solvaNexT", "OPTION", "OPTYOKO", Str(0)))
        gintRENDO = CShort(GetSetting("solvaNexT", "OPTION", "RENDO", Str(0)))
        gintAIRENDO = CShort(GetSetting("solvaNexT", "OPTION", "AIRENDO", Str(1)))

        GInt_DoNotShowRedYellow = CInt(GetSetting("solvaNexT", "OPTION", "DoNotShowREDYELLOW", Str(0)))

        gintOBIFLG = CShort(GetSetting("solvaNexT", "OPTION", "OBIFLG", Str(-4)))
        gintOSIDASI = CShort(GetSetting("solvaNexT", "OPTION", "OSIDASI", Str(0)))
        gintOSIDASIRoom = CShort(GetSetting("solvaNexT", "OPTION", "OSIDASIR", Str(1)))
        gintTEIAN = CShort(GetSetting("solvaNexT", "OPTION", "TEIAN", Str(0)))
        gintOPTCHO = CShort(GetSetting("solvaNexT", "OPTION", "OPTCHOU", Str(0)))

        gintTryLIMIT = CShort(GetSetting("solvaNexT", "OPTION", "OPTTRYLIMIT", Str(5)))

        gintTEIANV = CShort(GetSetting("solvaNexT", "OPTION", "TEIANV", Str(1)))
        gintSINTYOK = CShort(GetSetting("solvaNexT", "OPTION", "SINTYOK", Str(1)))
        gintOPT1JKN = CShort(GetSetting("solvaNexT", "OPTION", "OPT1JKN", Str(0)))
        gintOPT1JKI = CShort(GetSetting("solvaNexT", "OPTION", "OPT1JKI", Str(1)))
        gintJOHOV = CShort(GetSetting("solvaNexT", "OPTION", "JOHOV", Str(1)))
        gintNIDOBI = CShort(GetSetting("solvaNexT", "OPTION", "NIDOBI", Str(1)))
        gintTEIANColor = CShort(GetSetting("solvaNexT", "OPTION", "OPTTEICOLOR", Str(0)))
        gintLCNT = CShort(GetSetting("solvaNexT", "OPTION", "OPTLCNT", Str(0)))
        gintLSPCNT = CShort(GetSetting("solvaNexT", "OPTION", "OPTLSPCNT", Str(1)))
        gintSSName = CShort(GetSetting("solvaNexT", "OPTION", "SSName", -1))
        gintGuideMSG = CShort(GetSetting("solvaNexT", "OPTION", "GUIDEMSG", Str(0)))
        gintGuideMSGB = CShort(GetSetting("solvaNexT", "OPTION", "GUIDEMSGB", Str(0)))

        gintTCLSRen = CShort(GetSetting("solvaNexT", "OPTION", "OPTTCLSREN", Str(0)))

        GintMoveWithXButtonWheel = CInt(GetSetting("solvaNexT", "OPTION", "MXButtonW", Str(1)))
        GintTiltWheel = CInt(GetSetting("solvaNexT", "OPTION", "TiltWheel", Str(1)))


        ' When no OID value is stored, the ID falls back to whatever gstrUserID already holds.
        gstrUsrID = GetSetting("solvaNexT", "OPTION", "OID", gstrUserID)

        ' Only this user level reads the following flags and masks from the registry and shows the
        ' two menu items. Any other level zeroes them and hides the items, regardless of what is
        ' stored.
        If gintUsers = 5 Then
            gSPFlg = CShort(GetSetting("solvaNexT", "OPTION", "GSPFLG", Str(0)))
            gSPFlg2 = CShort(GetSetting("solvaNexT", "OPTION", "GSPFLG2", Str(0)))
            gSPFlgS = CShort(GetSetting("solvaNexT", "OPTION", "GSPFLGS", Str(0)))
            gSPFlgDG = CShort(GetSetting("solvaNexT", "OPTION", "GSPFLGDG", Str(0)))
            gSPFlgUnlockAll = CShort(GetSetting("solvaNexT", "OPTION", "GSPFLGZenkaijoUnlock", Str(0)))
            gintIdoSel = CShort(GetSetting("solvaNexT", "OPTION", "IDOSEL", Str(0)))
            gintSPv3 = CShort(GetSetting("solvaNexT", "OPTION", "SPv3", Str(0)))
            gintSWide = CShort(GetSetting("solvaNexT", "OPTION", "SWIDE", Str(0)))

            gintClassMASK = CShort(GetSetting("solvaNexT", "OPTION", "OPTMASKC", Str(0)))
            gintLessonMASK = CShort(GetSetting("solvaNexT", "OPTION", "OPTMASKL", Str(0)))

            mdi2020.Instance.pop1Kakikae.Visible = True
            mdi2020.Instance.pop2Kakikae.Visible = True
        Else
            gSPFlgUnlockAll = 0
            gSPFlg = 0
            gSPFlg2 = 0
            gSPFlgS = 0
            gSPFlgDG = 0
            gintIdoSel = 0
            gintSPv3 = 0

            gintClassMASK = 0
            gintLessonMASK = 0

            mdi2020.Instance.pop1Kakikae.Visible = False
            mdi2020.Instance.pop2Kakikae.Visible = False
        End If

        TenaVFLGC = CShort(GetSetting("solvaNexT", "OPTION", "TenaVFLGC", Str(1)))
        TenaVFLGR = CShort(GetSetting("solvaNexT", "OPTION", "TenaVFLGR", Str(0)))
        TenaVFLGL = CShort(GetSetting("solvaNexT", "OPTION", "TenaVFLGL", Str(0)))
        TenaVFLGT = CShort(GetSetting("solvaNexT", "OPTION", "TenaVFLGT", Str(1)))

        ' The mask is read as a raw string with default "0" and passed through fstriNMExpand
        ' instead of CShort.
        gintMASK = fstriNMExpand(GetSetting("solvaNexT", "OPTION", "OPTMASK", "0"))
        gintTeachMASK = CShort(GetSetting("solvaNexT", "OPTION", "OPTMASKT", Str(0)))
        gintSMASK = CShort(GetSetting("solvaNexT", "OPTION", "SMASK", Str(0)))

        gintSEIGEN = CShort(GetSetting("solvaNexT", "OPTION", "SEIGEN", Str(300)))

        gintHiruyasumi = CShort(GetSetting("solvaNexT", "USER", "HIRUYASUMI", Str(4)))
        ' Clamps a stored value that is not below gintHour to 0. For example, with gintHour = 6, a
        ' stored 4 stays 4, while a stored 6 or 7 becomes 0.
        If gintHiruyasumi >= gintHour Then
            gintHiruyasumi = 0
        End If

        ' Resets the view flags on every call, ignoring any earlier state. Indexes 1 to 6 become
        ' 1, and index 0 becomes 5.
        For i = 1 To 6
            SAViewFLG(i) = 1
        Next
        SAViewFLG(0) = 5

        ' Defaults to the current directory, and guarantees a trailing backslash so callers can
        ' append file names directly. For example, "C:\data" becomes "C:\data\".
        gstrAplPath = GetSetting("solvaNexT", "USER", "AplPath", CurDir())
        If Right(gstrAplPath, 1) <> "\" Then
            gstrAplPath = gstrAplPath & "\"
        End If

        ' A license result of 6 is returned to the caller as 0. All other values pass through
        ' unchanged.
        If fiRegCheck = 6 Then fiRegCheck = 0

        ' Each table is reallocated to two elements (indexes 0 and 1), discarding earlier
        ' contents.
        ReDim WKPrnTable(1)
        ReDim WKPrnTableC(1)
        ReDim WKPrnTableT(1)

        gstrOptReg = GetSetting("solvaNexT", "USER", "gstrOptReg", "0")


        ' The value "4" is replaced by the stored gstrPRVOptReg value. That value is written back
        ' as gstrOptReg, so the next start reads it directly.
        If gstrOptReg = "4" Then
            gstrOptReg = GetSetting("solvaNexT", "USER", "gstrPRVOptReg", "0")
            SaveSetting("solvaNexT", "USER", "gstrOptReg", gstrOptReg)
        End If

        ' Applies a profile override. For example, gstrOptReg "2" reads from section "OPTION2".
        ' Most defaults here are the values just loaded from the base section, so a key missing
        ' from the profile keeps its base value.
        If gstrOptReg <> "0" Then
            gintSIKO = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "SIKO", Str(gintSIKO)))
            gintONAJI = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "ONAJI", Str(gintONAJI)))
            gintONAJIJS = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "ONAJIJS", Str(gintONAJIJS)))
            gintONAJIJSEN = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "ONAJIJSEN", Str(gintONAJIJSEN)))
            gintABC = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "ABC", Str(gintABC)))
            gintOPTMAX = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTMAX", Str(gintOPTMAX)))
            gintOPTREN = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTREN", Str(gintOPTREN)))
            gintOPTRENBRK = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTRENBRK", Str(gintOPTRENBRK)))
            gintOPT1JKN = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPT1JKN", Str(gintOPT1JKN)))
            gintOPT1JKI = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPT1JKI", Str(gintOPT1JKI)))
            gintOPTGOZEN = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTGOZEN", Str(gintOPTGOZEN)))

            gintTCLSRen = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTTCLSREN", Str(gintTCLSRen)))
            gintOPTYOKO = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTYOKO", Str(gintOPTYOKO)))

            ' Unlike most neighbours, the default is the literal "0" rather than the current
            ' gintMASK. A profile without OPTMASK therefore resets the mask instead of inheriting
            ' it.
            gintMASK = fstriNMExpand(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTMASK", "0"))
            gintTeachMASK = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTMASKT", Str(gintTeachMASK)))
            gintSMASK = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "SMASK", Str(gintSMASK)))

            ' This also uses a fixed default of 0 rather than the base value, so a profile lacking
            ' the key clears it.
            GInt_DoNotShowRedYellow = CInt(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "DoNotShowREDYELLOW", Str(0)))

            gintOBIFLG = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OBIFLG", Str(gintOBIFLG)))
            gintNIDOBI = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "NIDOBI", Str(gintNIDOBI)))
            gintOSIDASI = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OSIDASI", Str(gintOSIDASI)))
            ' This default is fixed at 1, not the base gintOSIDASIRoom, so the profile never
            ' inherits a base value of 0 for this key.
            gintOSIDASIRoom = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OSIDASIR", Str(1)))
            gintTEIAN = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "TEIAN", Str(gintTEIAN)))
            gintOPTCHO = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTCHOU", Str(gintOPTCHO)))
            gintTryLIMIT = CShort(GetSetting("solvaNexT", "OPTION" + gstrOptReg, "OPTTRYLIMIT", Str(gintTryLIMIT)))
        End If

        ' These are read after the profile block and only from the base OPTION section, so
        ' selecting a profile never changes them.
        gintOPTMAdd = CShort(GetSetting("solvaNexT", "OPTION", "OPTMAdd", Str(1)))
        gintOPTMSAdd = CShort(GetSetting("solvaNexT", "OPTION", "OPTMSAdd", Str(1)))

        gintOPTDbl = CShort(GetSetting("solvaNexT", "OPTION", "OPTDbl", Str(1)))
        gintOPTMdbl = CShort(GetSetting("solvaNexT", "OPTION", "OPTMdbl", Str(1)))
        gintOPTMC = CShort(GetSetting("solvaNexT", "OPTION", "OPTMC", Str(1)))
        gintOPTMR = CShort(GetSetting("solvaNexT", "OPTION", "OPTMR", Str(1)))
        gintOPTML = CShort(GetSetting("solvaNexT", "OPTION", "OPTML", Str(1)))
        gintOPTMT = CShort(GetSetting("solvaNexT", "OPTION", "OPTMT", Str(1)))

        ' Turns error trapping back off before returning. The caller gets LicRegCheck's result,
        ' with 6 already mapped to 0.
        On Error GoTo 0

    End Function
End Module
