' Resets option state to an off baseline and resizes day and period tables. subGetOptOFF zeroes
' most flags, forces several limits negative, and reloads a few values from the registry under the
' key "OPTION" & gstrOptReg. InitDayAndHour grows the per-day and per-period arrays when the
' counts exceed their stored maximums.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module MainAndSub

    Public Sub subGetOptOFF()
        ' GetSetting is passed the current value as its default, so the value stays unchanged when
        ' no registry entry exists.
        gintSIKO = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        gintONAJI = 0
        gintONAJIJS = 0 'ver22.7.0の１
        gintONAJIJSEN = 0
        gintABC = 0
        gintNoTndm = 0
        GintNoOverHiruyasumi = 0
        ' -Abs keeps the magnitude while forcing the sign, so 5 and -5 both become -5.
        gintOPTMAX = -Abs(gintOPTMAX)
        gintOPTREN = -Abs(gintOPTREN)
        gintOPTRENBRK = 0
        gintOPT1JKN = -Abs(gintOPT1JKN)
        gintOPT1JKI = -Abs(gintOPT1JKI)
        gintOPTGOZEN = 0
        gintTCLSRen = 0 'ver24.0.0
        gintOPTYOKO = 0 'ver22.2.1
        gintMASK = fstriNMExpand("0") '７日
        gintTeachMASK = 0
        gintSMASK = 0 '分校
        gintOBIFLG = -Abs(gintOBIFLG) 'ver22.0.0
        gintNIDOBI = 0 '２行に跨る条件ver20.3.0
        GintAfter_CLAB = 0 'ver24.0.0
        GintAfter_TEAB = 0 'ver24.0.0

        gintOSIDASI = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        ' Unlike the neighbouring reads, this one falls back to 1 rather than the current value.
        gintOSIDASIRoom = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OSIDASIR", 1)
        gintTEIAN = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        gintOPTCHO = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)

        gintTryLIMIT = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)

        gstrOptionSettei = GetSetting("solvaNexT", "OPTION" & gstrOptReg, "SetteiName", "全解除")

    End Sub

    Public Function InitDayAndHour() As Boolean
        ' The table is rebuilt only when either count exceeds 16; otherwise its current size is
        ' kept.
        If gintDay > 16 OrElse gintHour > 16 Then
            If gintDay > gintHour Then
                gintobiNum = Nothing
                ' ReDim discards the old table and sizes both dimensions on the larger count, e.g. 20
                ' days and 8 periods gives (20, 21).
                ReDim gintobiNum(gintDay, gintDay + 1)
            Else
                gintobiNum = Nothing
                ReDim gintobiNum(gintHour, gintHour + 1)
            End If
        End If

        If gintDay > gintDayMAX Then
            ' Array.Resize keeps existing entries, and gintDay + 1 slots make index gintDay valid.
            Array.Resize(gstrDay, gintDay + 1)                      '"日" & strDayHeader
            Array.Resize(gstrPrintDATE, gintDay + 1)           'ver21.2.4
            Array.Resize(gstrCSVDATE, gintDay + 1)             'ver21.2.4
        End If

        If gintHour > gintHourMAX Then
            Array.Resize(gstrHour, gintHour + 1)                    '"コマ"
        End If

        Call TENAOSI.TenaARI.Initialize()
        gintMASK.Initialize()

    End Function

End Module
