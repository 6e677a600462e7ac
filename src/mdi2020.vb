Partial Public Class mdi2020

    'My.Forms.mdi2020 と同じウィンドウ
    Public Shared ReadOnly Property Instance() As mdi2020
        Get
            Return My.Forms.mdi2020
        End Get
    End Property

    '最近使ったファイルを開く。ファイルが無いときはその項目を一覧から外す
    Public Sub MRecent_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripItem = CType(sender, ToolStripItem)
        If Not FileExists(item.Text) Then
            ' The item's MergeIndex is passed to RegSort as its position, and the missing file is
            ' never opened.
            RegSort(CShort(item.MergeIndex))
            Exit Sub
        End If
        fintOpenDataFile(item.Text)
    End Sub

    '最近使ったファイルの項目で Delete キーを押すと、確認して一覧から外す
    Public Sub MRecent_Keydown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode <> Keys.Delete Then Exit Sub
        For Each item As ToolStripItem In menuFile.DropDownItems
            ' Only the first selected recent item is removed; the MRecent item itself is skipped.
            If item.Selected AndAlso item.Name.StartsWith("MRecent") AndAlso item IsNot MRecent Then
                subCutRecentFiles(item.Text)
                RegSort(0)
                Exit For
            End If
        Next
    End Sub

    Public Sub menuSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menuSaveAs.Click
        Dim strFile As String = gstrDataPathName & gstrDataFileName
        strFile = fstrGetPathName(-2, strFile)
        ' An empty path ends the save with nothing changed.
        If strFile = "" Then Exit Sub
        ' A nonzero result stops here, so the path globals, title and recent list still name the
        ' old file.
        If fintPutIdeFile(strFile) <> 0 Then Exit Sub
        SeparatePathAndFile(strFile, gstrDataPathName, gstrDataFileName)
        gstrDESTPATH = strFile
        ' Keeps the title up to the first full-width space and appends the new file name; with no
        ' such space, InStr gives 0 and the title becomes just the file name.
        Text = Strings.Left(Text, InStr(Text, "　")) & gstrDataFileName
        subPutRecentFiles(strFile)
        RegSort(0)
        gintUpdateFlg = 0
    End Sub

End Class
