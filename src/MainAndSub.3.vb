' Keeps a most-recent-files list in the per-user settings store under "solvaNexT"/"Recent", with
' entries keyed "1" to "N" (newest first) and the count kept in "Num". subPutRecentFiles pushes a
' file to the top, and subCutRecentFiles or RegSort take entries out. subGetRecentFiles rebuilds
' the File menu items from the stored keys. RegSort calls it after editing, so the menu follows
' the store. giRecentNumber is the shared in-memory copy of "Num", and each routine re-reads it
' from the store first.
Imports SolvaNex.Define

Partial Module MainAndSub

    Sub subGetRecentFiles()
        '//
        '// 最新フォルダ名の読み込み
        '//
        On Error Resume Next '//エラートラップON
        giRecentNumber = CShort(GetSetting("solvaNexT", "Recent", "Num", CStr(0)))
        If giRecentNumber = 0 Then
            Exit Sub
        End If
        Dim iRecent As Short
        ' Counts above 20 are clamped and written back, so at most 20 menu items are built and
        ' keys beyond "20" are no longer read.
        If giRecentNumber > 20 Then
            giRecentNumber = 20
            SaveSetting("solvaNexT", "Recent", "Num", giRecentNumber.ToString)
        End If
        Dim strRecent As String
        For iRecent = 1 To giRecentNumber
            strRecent = GetSetting("solvaNexT", "Recent", CStr(iRecent), "")
            '//SDIバージョンを踏まえるために1-10まで最初からメニュー項目あるものとする。
            '//SDIバージョンを踏まえて既定値としているメニューアイテムへの最近ファイルメニューの追加の場合はiRecent+10から開始とする。
            mdi2020.Instance.menuFile.DropDownItems.Insert(iRecent + 10, New ToolStripMenuItem(strRecent))
            mdi2020.Instance.menuFile.DropDownItems.Item(iRecent + 10).MergeIndex = iRecent
            mdi2020.Instance.menuFile.DropDownItems.Item(iRecent + 10).Name = "MRecent" & iRecent.ToString
            '// イベントハンドラを一旦解除した後追加（重複するイベントを制御するゆえ）
            RemoveHandler mdi2020.Instance.menuFile.DropDownItems.Item(iRecent + 10).Click, AddressOf mdi2020.Instance.MRecent_Click
            AddHandler mdi2020.Instance.menuFile.DropDownItems.Item(iRecent + 10).Click, AddressOf mdi2020.Instance.MRecent_Click
            ' The recent-files template item stays hidden once at least one real entry has been
            ' added.
            mdi2020.Instance.MRecent.Visible = False
        Next iRecent

        'キーボードでの操作を可能にする

        RemoveHandler mdi2020.Instance.menuFile.DropDown.KeyUp, AddressOf mdi2020.Instance.MRecent_Keydown
        AddHandler mdi2020.Instance.menuFile.DropDown.KeyUp, AddressOf mdi2020.Instance.MRecent_Keydown

    End Sub


    '// ****************************************************************
    '// 概要    : 開いたファイルを最新ファイルリストの先頭に登録
    '// 戻り値  : なし
    '//
    '// ****************************************************************
    Sub subPutRecentFiles(ByVal sAddFile As String)

        Dim iRecent As Short
        Dim strData As String
        Dim strWork As String

        '// 最新フォルダー数を取得する関数GetSettingを使用
        giRecentNumber = CShort(GetSetting("solvaNexT", "Recent", "Num", CStr(0)))
        '// 追加するデータがない場合はこの関数を抜ける
        If sAddFile = "" Then Exit Sub
        SaveSetting("solvaNexT", "USER", "LastFile", sAddFile)
        '///////////////////////////////////////////////////////////////////////////
        '// 新しいファイルを一番先頭にしてリストを更新する
        '// SaveSettingを使い、レジストリに値をセットする
        '///////////////////////////////////////////////////////////////////////////
        strData = sAddFile
        ' Each slot takes the value carried down from above. Adding B to A,B,C gives B,A,C and
        ' stops when the old B is reached, so the count is unchanged.
        For iRecent = 1 To giRecentNumber

            '// 以前のレコードデータを読み込む
            strWork = GetSetting("solvaNexT", "Recent", CStr(iRecent), "")
            '// 最新データ（リストの一番上に更新し、順番に下げる）
            SaveSetting("solvaNexT", "Recent", CStr(iRecent), strData)

            '// 一度 strData にセットした値と同じが次のレコードにあれば、
            '// 処理を終了
            If strWork = sAddFile Then
                Exit Sub
            ElseIf strWork = "" Then
                ' An empty slot ends the shift early, so gaps in the stored list are filled in
                ' without raising the count.
                Exit Sub
            End If
            ' The displaced entry is carried to the next slot. If the loop finishes, that last
            ' entry is appended below, so adding D to A,B,C gives D,A,B,C with Num 4.
            strData = strWork
        Next iRecent
        '// 最新データを書き込む
        '// SaveSettingをつかってレジストリに書き込む
        If giRecentNumber = 0 Then
            ' An empty list is first given slot 1 and Num 1. The lines below then rewrite slot 1
            ' and Num with the same values.
            SaveSetting("solvaNexT", "Recent", CStr(1), strData)
            SaveSetting("solvaNexT", "Recent", "Num", CStr(1))
        End If
        '// 登録ファイル数を加算する
        giRecentNumber = giRecentNumber + 1
        SaveSetting("solvaNexT", "Recent", CStr(giRecentNumber), strData)
        SaveSetting("solvaNexT", "Recent", "Num", CStr(giRecentNumber))

    End Sub

    '// ****************************************************************
    '// 概要    : リーストからひとつ消す
    '// 戻り値  : なし
    '//
    '// ****************************************************************
    Sub RegSort(ByVal Index As Short)
        Dim intRecentCount As Integer
        Dim i As Integer
        Dim bfrStr As String

        ' Index 0 only strips the menu items. The loop bound is evaluated once, so it removes
        ' Count-12 items at index 11, which keeps the first 11 items and the last one.
        If Index = 0 Then
            For i = 11 To mdi2020.Instance.menuFile.DropDownItems.Count - 2
                mdi2020.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next
        Else
            DeleteSetting("solvaNexT", "Recent", CStr(Index))
            intRecentCount = GetSetting("solvaNexT", "Recent", "Num", "")
            If Index < intRecentCount Then
                ' Removing index 2 from three entries copies slot 3 into slot 2, then deletes key
                ' "3", leaving Num at 2.
                For i = Index + 1 To intRecentCount
                    bfrStr = GetSetting("solvaNexT", "Recent", CStr(i), "")
                    SaveSetting("solvaNexT", "Recent", CStr(i - 1), bfrStr)
                Next
            End If
            If intRecentCount <> 1 And Index <> intRecentCount Then
                DeleteSetting("solvaNexT", "Recent", CStr(intRecentCount))
            End If

            SaveSetting("solvaNexT", "Recent", "Num", CStr(intRecentCount - 1))
            ' Removes as many menu items as there were entries before the removal, then the call
            ' below rebuilds the items from the shortened store.
            For i = 1 To intRecentCount
                mdi2020.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next
        End If
        subGetRecentFiles()
        Application.DoEvents()

    End Sub
    '// ****************************************************************
    '// 概要    : 最新ファイルリストの１つのデータを削除
    '// 戻り値  : なし
    '//
    '// ****************************************************************
    Sub subCutRecentFiles(ByRef sAddFile As String)

        On Error Resume Next '//エラートラップON
        Dim strData As String
        Dim iRecent As Integer
        Dim strMsg As String

        giRecentNumber = CShort(GetSetting("solvaNexT", "Recent", "Num", CStr(0)))
        giRecentNumMAX = CShort(GetSetting("solvaNexT", "Recent", "Max", CStr(12)))
        If sAddFile = "" Then Exit Sub
        strMsg = sAddFile & "を最近扱ったファイルリストから削除しますか"
        If MsgBox(strMsg, MsgBoxStyle.YesNo, "削除の確認") = MsgBoxResult.No Then Exit Sub
        If sAddFile = GetSetting("solvaNexT", "USER", "LastFile", "") Then
            SaveSetting("solvaNexT", "USER", "LastFile", "")
            gstrLastFile = ""
        End If
        ' With one entry or none, the whole list is cleared whether or not the single entry
        ' matches.
        If giRecentNumber = 1 Or giRecentNumber <= 0 Then
            giRecentNumber = 0
            SaveSetting("solvaNexT", "Recent", "Num", CStr(0))
            SaveSetting("solvaNexT", "Recent", "1", "")
            Exit Sub
        End If
        strData = GetSetting("solvaNexT", "Recent", CStr(giRecentNumber), "")
        SaveSetting("solvaNexT", "Recent", "Num", CStr(giRecentNumber - 1))
        SaveSetting("solvaNexT", "Recent", CStr(giRecentNumber), "")
        giRecentNumber = giRecentNumber - 1
        ' Walks upward from the end, carrying each entry into the slot above it until the carried
        ' value is the target. Removing B from A,B,C,D gives A,C,D, and removing D just drops the
        ' last slot.
        For iRecent = giRecentNumber To 1 Step -1
            If strData = sAddFile Then
                Exit For
            Else
                strMsg = GetSetting("solvaNexT", "Recent", CStr(iRecent), "")
                SaveSetting("solvaNexT", "Recent", CStr(iRecent), strData)
                strData = strMsg
            End If

        Next iRecent


    End Sub
End Module
