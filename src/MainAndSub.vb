' Starts the application and keeps the shared state that the rest of the program reads. Main
' checks registration and starts a background thread. It loads marker bitmaps from resources and
' reads options from the registry. If the first command-line argument names a file, Main loads it;
' after a successful load, SetREPandTena opens the matching result windows. It then sets menu
' visibility from gintUsers and runs the main MDI form. The other procedures work on the same
' module-level globals: subGuideMES steps through guide messages, CountTjikan counts each
' teacher's hours into Tjikan, and UpdateTJAJS and updateCJAJS repaint open child windows.
Imports SolvaNex.CommonConst
Imports SolvaNex.user32
Imports SolvaNex.Rijyoh
Imports System.Threading
Partial Module MainAndSub
    ''' <summary>
    ''' When this is 1, Main hides and disables a fixed set of menus and shows frmKidou; any other
    ''' value shows those menus and frmKidouSP. Main reads it after subGetReg(0).
    ''' </summary>
    Public gintUsers As Integer
    Public gstrUserID As String
    Public GStrUSERLicence As String
    Public gstrUserName As String
    Public gstrUserCName As String
    Public TranTBL() As Integer
    Public Lslist() As Integer
    Public gstrCSVReg As String
    Public gstrPrtReg As String
    Public VokFlg As Boolean = True '音声警告フラグ


    Public gstrLastFile As String

    '-----------生徒指定関連
    Public gintSTANI As Integer     '生徒名単位
    Public gstrSNAME As String      '生徒名
    Public gstrSNAME1 As String      '生徒名
    Public gstrSNAME2 As String      '生徒名
    Public gintSansyo As Integer    '再表示の参照単位
    Public gintSNameSS As Integer   '生徒クラス、学科コード
    Public gintSNameSFlg As Integer '指定開始位置
    Public gintSNameNFlg As Integer '指定人数
    '-----------授業指定関連
    Public gintJTANI As Integer     '授業名単位
    Public gstrSJNAME As String    '授業名
    Public gintJNameJJ As Integer   '授業コード
    Public gintJNameSFlg As Integer '指定開始位置
    Public gintJNameNFlg As Integer '指定人数
    '---------拘束条件追加
    '授業項目指定
    Public gintKTANI() As Integer   '拘束項目
    Public gstrKJNAME As String     '拘束項目名
    Public gintKNameJJ As Integer   '拘束事項コード
    Public gintKNameSFlg As Integer '指定開始位置
    Public gintKNameNFlg As Integer '指定人数
    '-------------
    Public gintDisp2 As Integer     '戻し表示。
    Public ForceCloseAll As Boolean = False

    ''' <summary>
    ''' Shows the next message in gstrGuideMES, treating gintGuideFLG as the last index and
    ''' gintGuideNum as the current one. For example, with FLG=3 and Num=0, it shows 1, then 2 on
    ''' OK, then 3. The last message clears FLG, so later calls return at once.
    ''' </summary>
    Public Sub subGuideMES()
        Dim strMESSAGE As String
        If gintGuideFLG = 0 Then Exit Sub '　表示不要なら、処理中止。

        strMESSAGE = "ガイドメッセージ"
        ' The index wraps to 1 once it reaches the last index, so a call made when Num equals FLG
        ' restarts the sequence.
        If gintGuideFLG = gintGuideNum Then
            gintGuideNum = 1
        Else
            gintGuideNum = gintGuideNum + 1
        End If
        '====================================
        '   表示項目が存在しない時は、処理を中止
        '====================================
        If gstrGuideMES(gintGuideNum) = "" Then
            MsgBox("情報表示を確認して下さい", , strMESSAGE)
            Exit Sub
        End If

        Dim stQMESSAGE As String
        If gintGuideFLG > gintGuideNum And gstrGuideMES(gintGuideNum) <> "" Then
            strMESSAGE = "ガイドメッセージ(続きあり)"
            stQMESSAGE = gstrGuideMES(gintGuideNum) & "" _
                            & vbCr & vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-" _
                            & "[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します"
            ' A plain MsgBox offers only OK, so Ok calls this procedure again for the next index;
            ' recursion grows by one level for each remaining message.
            If MsgBox(stQMESSAGE, , strMESSAGE) = MsgBoxResult.Ok Then subGuideMES()
        Else
            stQMESSAGE = gstrGuideMES(gintGuideNum) & "" _
                            & vbCr & vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-" _
                            & "[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します"
            MsgBox(stQMESSAGE, , strMESSAGE)
            ' After the last message the flag is cleared, so the first test makes later calls exit
            ' until something sets gintGuideFLG again.
            gintGuideFLG = 0
        End If

        '   --- MSG で　はい しかし、次が無い時　は、表示 終了。

    End Sub
    ''' <summary>
    ''' Rebuilds Tjikan per teacher: column 1 and column 2 count two groups of hour kinds from
    ''' fintLjikanT, and column 0 is their sum. Kind 1 always goes to column 1. Kind 3 goes to
    ''' column 1 only when gintLSPCNT is 0. Kind 2 goes to column 2 only when gintLCNT is 0, and
    ''' kind 4 only when both are 0. Any other kind is skipped. Example: three kind-1 and two kind-2
    ''' hours give (3,2,5) with gintLCNT=0, but (3,0,3) otherwise.
    ''' </summary>
    Public Sub CountTjikan()

        Try
            '   授業時間数のカウント関数

            Dim intTeach As Integer
            Dim intDAY As Integer, intHOUR As Integer, intKind As Integer


            ' ReDim without Preserve zeroes every count, and it runs before the guard, so zero
            ' teachers, days or hours leave a zeroed array. Row 0 is never filled because the
            ' loops start at 1.
            ReDim Tjikan(gintTeach + 1, 2)

            '--- teacher init
            If gintTeach <= 0 Or gintDay <= 0 Or gintHour <= 0 Then Exit Sub


            For intTeach = 1 To gintTeach '#### gintteach 訂正 200325

                For intDAY = 1 To gintDay
                    For intHOUR = 1 To gintHour
                        ' The cell is read day first, then hour, both from 1, so DDHH must hold at
                        ' least gintDay days of gintHour hours for each teacher.
                        intKind = fintLjikanT(InTeach2020(intTeach).DDHH(intDAY)(intHOUR), intTeach)
                        Select Case intKind
                            Case 1
                                Tjikan(intTeach, 1) = Tjikan(intTeach, 1) + 1 '   Jyugyou
                                Tjikan(intTeach, 0) = Tjikan(intTeach, 0) + 1
                            Case 2
                                If gintLCNT = 0 Then
                                    Tjikan(intTeach, 2) = Tjikan(intTeach, 2) + 1
                                    Tjikan(intTeach, 0) = Tjikan(intTeach, 0) + 1
                                End If
                            Case 3
                                If gintLSPCNT = 0 Then
                                    Tjikan(intTeach, 1) = Tjikan(intTeach, 1) + 1
                                    Tjikan(intTeach, 0) = Tjikan(intTeach, 0) + 1
                                End If
                            Case 4
                                If gintLCNT = 0 And gintLSPCNT = 0 Then
                                    Tjikan(intTeach, 2) = Tjikan(intTeach, 2) + 1
                                    Tjikan(intTeach, 0) = Tjikan(intTeach, 0) + 1
                                End If
                        End Select
                    Next intHOUR
                Next intDAY

            Next intTeach
        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' Repaints the teacher status windows among the MDI children, matched by form name. frmTeachJA
    ''' is painted through its shared Instance, with the child passed in; frmTeachJS is painted
    ''' through a late-bound call on the child itself, resolved at run time because mdiChild is
    ''' typed Object.
    ''' </summary>
    Public Sub UpdateTJAJS()
        'Visible 授業　状況　表示
        For Each mdiChild As Object In mdi2020.Instance.MdiChildren

            If mdiChild.Name = "frmTeachJA" Then
                frmTeachJA.Instance.frmTeachJA_Paint(mdiChild)
            ElseIf mdiChild.Name = "frmTeachJS" Then
                mdiChild.frmTeachJS_Paint(mdiChild)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same pattern as UpdateTJAJS for the class status windows: frmClassJA is painted through its
    ''' shared Instance, and frmClassJS through a late-bound call on the child.
    ''' </summary>
    Public Sub updateCJAJS()
        'Visible　クラス授業　状況　表示
        For Each mdiChild As Object In mdi2020.Instance.MdiChildren
            If mdiChild.Name = "frmClassJA" Then
                frmClassJA.Instance.frmClassJA_Paint(mdiChild)
            ElseIf mdiChild.Name = "frmClassJS" Then
                mdiChild.frmClassJS_Paint(mdiChild)
            End If
        Next

    End Sub
    ''' <summary>
    ''' メイン実行ルーチン
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Main()
        Dim ResourceGetFileName As String            '検索するファイルの条件
        Dim i As Integer

        '---------------------------------------
        gstrAplPath = "Z:ﾁﾆ\"

        gintCores = System.Environment.ProcessorCount   'cpu数を渡す
        ' Height ratio against a 12-pixel font; for example, a default font 15 pixels high gives
        ' 0.8.
        GSngSysFntHRatio = 12.0F / SystemFonts.DefaultFont.Height  '   標準フォント の縦変換　比率
        gintResolution = Screen.PrimaryScreen.Bounds.Width  '  20200520 横 解像度

        '====ユーザー登録状態を調べる
        If fiRegCheck() = 0 Then
            MsgBox("ユーザー登録が正しく行われていません。再度ｾｯﾄｱｯﾌﾟを行ってください。", vbCritical, "エラーメッセージ")
            End
        End If

        '-----
        ' IDEA専用TBLへ登録
        Dim Threads As Thread = New Thread( _
            New ThreadStart(AddressOf subInitTBL))
        ' Main does not wait for this thread; the rest of startup and the message loop run while
        ' subInitTBL works.
        Threads.Start()

        '-----

        '   ---- CLICK marks in ARRAY --- 画像の登録
        For i = 0 To 63
            ResourceGetFileName = "New_Mark_" & i.ToString
            ' Fills ClsO(0) to ClsO(63) from resources named New_Mark_0 to New_Mark_63. A name the
            ' resource manager cannot find returns Nothing, which leaves that slot empty.
            ClsO(i) = CType(My.Resources.ResourceManager.GetObject(ResourceGetFileName), Bitmap)
        Next


        ' Resource names are numbered one above the array index: SinG(0) holds i2000m1 and SinK(7)
        ' holds i2000n8.
        For i = 0 To 7
            ResourceGetFileName = "i2000m" & (i + 1).ToString()
            SinG(i) = CType(My.Resources.ResourceManager.GetObject(ResourceGetFileName), Bitmap)

            ResourceGetFileName = "i2000n" & (i + 1).ToString()
            SinK(i) = CType(My.Resources.ResourceManager.GetObject(ResourceGetFileName), Bitmap)

        Next

        PictIcnDrg = New Cursor(My.Resources._2003point2.Handle)
        PictIcnMou = Cursors.Default

        Try

            RefreshTenatblV_Shitei()
            TenaAflg = 0
            ' GetSetting returns "0" when the key is absent, so both guide options start off on a
            ' fresh install.
            gintGuideMSG = CType(GetSetting("solvaNexT", "OPTION", "GUIDEMSG", CStr(0)), Short)
            gintGuideMSGB = CType(GetSetting("solvaNexT", "OPTION", "GUIDEMSGB", CStr(0)), Short)
            ' The inner Try lets startup go on if changing to the application folder fails.
            Try
                If System.IO.Directory.Exists(gstrAplPath) Then
                    ChDrive(gstrAplPath)
                    ChDir(gstrAplPath)
                End If

            Catch ex As Exception

            End Try


            '-----------------

            Printing.GBolTextFile = True


            TeianYSize = 0  '戻し
            JyugyoYSize = 0
            SentakYSize = 0

            '   <プログラムのファイルパス> <データファイルのパス>

            Dim strARG As String()
            Dim strStoArg As String

            ' Element 0 is the program path, so a data file can only come from element 1; every
            ' other case jumps straight to toNamtest.
            strARG = Environment.GetCommandLineArgs
            If strARG Is Nothing Then GoTo toNamtest

            If strARG.Length <= 1 Then GoTo toNamtest
            If strARG(1) Is Nothing Then GoTo toNamtest
            If strARG(1) = "" Then GoTo toNamtest

            ' All double quotes are removed here, so a path passed as "C:\a b\x.ide" keeps its
            ' spaces and loses only the quotes.
            strStoArg = Trim(strARG(1).Replace(Chr(34), "").Trim())

            If Left(strStoArg, 1) = Chr(34) Then Mid(strStoArg, 1, 1) = " "

            If Right(strStoArg, 1) = Chr(34) Then
                strStoArg = Left(strStoArg, Len(strStoArg) - 1)
            End If
            strStoArg = Trim(strStoArg)

            If FileExists(strStoArg) Then
                ' Splits the path into gstrDataPathName and gstrDataFileName, while gstrDESTPATH
                ' keeps the full path for the loaders.
                SeparatePathAndFile(Trim(strStoArg), gstrDataPathName, gstrDataFileName) '   名前分離関数
                gstrDESTPATH = Trim(strStoArg)
                '   IDE ?ファイル読み込み。.
                If LCase(Right(Trim(gstrDataFileName), 3)) = "ide" Or LCase(Right(Trim(gstrDataFileName), 4)) = "idex" Then

                    ' A return of 0 means success: the title shows the file name and the path goes
                    ' to the recent-files list. Any other value marks the title, clears the path
                    ' and resets the menus through mode 0.
                    If funGetIdeFile(gstrDESTPATH) = 0 Then
                        mdi2020.Instance.Text = "イデアのＡＩ時間割 2024 Pro 体験版　" & gstrDataFileName
                        subPutRecentFiles(gstrDataPathName & gstrDataFileName)
                    Else
                        mdi2020.Instance.Text = "イデアのＡＩ時間割 2024 Pro 体験版　" & gstrDataFileName & "（エラー）"
                        gstrDESTPATH = ""
                        '   --- 読みこ失敗。(ダイアログの時は修復方法を使用)
                        gintModeFLG = 0
                        subMenuSET()

                    End If
                Else
                    ' On success the last character of the name becomes "e" (for example,
                    ' "plan.idd" becomes "plan.ide"), so a later save writes the new format, as
                    ' the message says. gintUpdateFlg is set whether or not the read worked.
                    If subGetiddFILE(gstrDESTPATH, "HCLTSJ") = 0 Then
                        Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
                        mdi2020.Instance.Text = "イデアのＡＩ時間割 2024 Pro 体験版　" & gstrDataFileName
                        MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", MsgBoxStyle.OkOnly, "確認")
                    Else
                        gstrDESTPATH = ""
                    End If
                    gintUpdateFlg = 1
                End If
                ' A failed read of either format clears gstrDESTPATH, so SetREPandTena runs only
                ' after a successful one.
                If gstrDESTPATH = "" Then
                    gstrDataFileName = ""
                Else
                    '   --- REP / 
                    SetREPandTena()
                End If

            End If

' Reached both after a load and when no usable argument was given; a name containing the
' automatic-backup file name forces Save As at once.
toNamtest:
            '-----自動バックアップファイルの時
            If InStr(gstrDataFileName, "自動バックアップ.ide") <> 0 Then
                MsgBox("自動バックアップファイルを開きました。名前を変えて保存して下さい", MsgBoxStyle.Critical, "保存して下さい")
                mdi2020.Instance.menuSaveAs_Click(mdi2020.Instance, New System.EventArgs)
            End If
            '------- レジストリを初期化する　20170215 
            subGetReg(0)

            ' The two branches set the same menu items to opposite states, so a menu added to one
            ' list needs adding to the other.
            If gintUsers = 1 Then
                mdi2020.Instance.menuOptionSP.Visible = False
                mdi2020.Instance.menuSjyugyoA.Visible = False
                mdi2020.Instance.menuShiteiITIRAN.Visible = False
                mdi2020.Instance.menuShiteiNo1.Visible = False
                mdi2020.Instance.menuShiteiNo2.Visible = False
                mdi2020.Instance.menuShiteiNo3.Visible = False
                mdi2020.Instance.menuShiteiNo4.Visible = False
                mdi2020.Instance.menuShiteiITIRAN.Enabled = False
                mdi2020.Instance.menuShiteiNo1.Enabled = False
                mdi2020.Instance.menuShiteiNo2.Enabled = False
                mdi2020.Instance.menuShiteiNo3.Enabled = False
                mdi2020.Instance.menuShiteiNo4.Enabled = False
                mdi2020.Instance.menuHAZUSHIDH.Visible = False
                mdi2020.Instance.pop1Kakikae.Visible = False
                mdi2020.Instance.pop2Kakikae.Visible = False
                mdi2020.Instance.menuKantanG.Visible = False
                mdi2020.Instance.pop2komaDel.Visible = False
                mdi2020.Instance.Pop1komaDel.Visible = False
                mdi2020.Instance.Pop1komaAdd.Visible = False
                mdi2020.Instance.Pop2komaAdd.Visible = False
                mdi2020.Instance.menuJSJs.Visible = False
                mdi2020.Instance.ToolsTohgoh.Visible = False
                mdi2020.Instance.MenuHanZen.Visible = False
                mdi2020.Instance.pop1HuriSeigen.Visible = False
                mdi2020.Instance.pop1HuriSeigenK.Visible = False
            Else
                mdi2020.Instance.menuOptionSP.Visible = True
                mdi2020.Instance.menuSjyugyoA.Visible = True
                mdi2020.Instance.menuShiteiITIRAN.Visible = True
                mdi2020.Instance.menuShiteiNo1.Visible = True
                mdi2020.Instance.menuShiteiNo2.Visible = True
                mdi2020.Instance.menuShiteiNo3.Visible = True
                mdi2020.Instance.menuShiteiNo4.Visible = True
                mdi2020.Instance.menuShiteiITIRAN.Enabled = True
                mdi2020.Instance.menuShiteiNo1.Enabled = True
                mdi2020.Instance.menuShiteiNo2.Enabled = True
                mdi2020.Instance.menuShiteiNo3.Enabled = True
                mdi2020.Instance.menuShiteiNo4.Enabled = True
                mdi2020.Instance.menuHAZUSHIDH.Visible = True
                mdi2020.Instance.pop1Kakikae.Visible = True
                mdi2020.Instance.pop2Kakikae.Visible = True
                mdi2020.Instance.menuKantanG.Visible = True
                mdi2020.Instance.pop2komaDel.Visible = True
                mdi2020.Instance.Pop1komaDel.Visible = True
                mdi2020.Instance.Pop1komaAdd.Visible = True
                mdi2020.Instance.Pop2komaAdd.Visible = True
                mdi2020.Instance.menuJSJs.Visible = True
                mdi2020.Instance.ToolsTohgoh.Visible = True
                mdi2020.Instance.MenuHanZen.Visible = True
                mdi2020.Instance.pop1HuriSeigen.Visible = True
                mdi2020.Instance.pop1HuriSeigenK.Visible = True
            End If

            mdi2020.Instance.Visible = True
            ' The startup dialog is skipped when the command line holds anything beyond the quoted
            ' or bare executable path, so a launch with a file opens only the main window.
            If Trim(Environment.CommandLine) = "" Then
            ElseIf Environment.CommandLine.Replace("""", "").Trim() = Application.ExecutablePath Then

            Else
                GoTo kasoTo
            End If



            '-----------------
            If gintUsers = 1 Then
                ' Shown modeless with the main form as owner; it appears once Application.Run
                ' starts the message loop.
                frmKidou.Instance.Show(mdi2020.Instance)
            Else
                frmKidouSP.Instance.Show(mdi2020.Instance)
            End If
kasoTo:
            ' Blocks until the main form closes, so Main ends when the application ends; an
            ' exception anywhere in startup is reported by the message below.
            Application.Run(mdi2020.Instance)

        Catch ex As Exception
            MsgBox("起動中にエラーが発生しました。" & vbCrLf & ex.Message, vbCritical, "エラーメッセージ")
        End Try

    End Sub
    ''' <summary>
    ''' Called after a successful file load. It switches the menus to mode 2 and sets the title.
    ''' When GintFileState is 1, it shows the report window, and also frmTenall2 if there are any
    ''' lessons and gintAIRENDO is set. Otherwise it prepares data with Set_tNen and shows frmTestV.
    ''' </summary>
    Public Sub SetREPandTena()
        '------ 055 repファイルがある時　表示
        gintModeFLG = 2
        subMenuSET()
        mdi2020.Instance.Text = "イデアのＡＩ時間割 2024 Pro 体験版　" & gstrDataFileName

        If GintFileState = 1 Then
            frmAutoReport.Instance.Enabled = True '0401
            frmAutoReport.Instance.Show()
            frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
            If ((gintJyugyo + gintSJyugyo > 0) And gintAIRENDO) Then
                frmTenall2.Instance.Show()
                frmTenall2.Instance.WindowState = FormWindowState.Normal
                frmTenall2.Instance.Enabled = True
            End If
        Else
            Set_tNen()
            frmTestV.Instance.Show()
        End If
    End Sub

End Module
