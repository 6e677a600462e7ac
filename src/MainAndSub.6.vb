' Shows a file dialog and returns the chosen full path, or "" on a cancel, on an error, or for a
' code that shows no dialog. When Printing.GBolTextFile is False no dialog appears; a temporary
' file path kept in the registry is reused, or recreated when missing, then stored again and
' returned. Otherwise the signed intSEL code picks a case that sets up the two dialogs shared on
' mdi2020.Instance: code 11 and the negative codes that have a body show the Save dialog, and the
' other positive codes show the Open dialog. Any setting a case leaves untouched carries over from
' earlier calls. Afterwards the Open dialog's FileName is passed to SeparatePathAndFile together
' with Define.gstrGetPath and Define.gstrGetFile.
Imports System.IO

Partial Module MainAndSub
    '-----------------------------------------------------------------------
    '機能：ファイルダイアログをPath付で表示開く、保存
    '-----------------------------------------------------------------------
    '引数：intSEL = 0:指定なし
    '                  1:時間割データ[以前のバージョン用 IDD]の読込
    '                  2:時間割データ[IDEX/IDE]の読込
    '                  3:時間割データ[IDEX/IDE/IDD]の読込
    '                  4:授業簡単設定データ[IDX]の読込
    '                  9:教室データの入出力
    '                  -2:時間割データ(IDEX/IDE)の保存
    '                  -4:授業簡単設定（IDX)データの保存
    '                  -8:テキストデータの保存
    '                  -10:先生順データの保存
    '      strFilename:ファイル名を指定する場合に記入。
    Public Function fstrGetPathName(intSEL As Integer, ByRef strFilename As String) As String

        ' In this branch intSEL and strFilename are ignored and the Define path and file globals
        ' keep whatever they held before. The branch also runs before the Try, so an exception
        ' from the registry or the file system reaches the caller instead of the Catch below.
        If Printing.GBolTextFile = False Then
            '出力した時記録したファイル名を読み込む
            Printing.TempFileN = GetSetting("solvaNexT", "OPTION", "TEMPPATH")

            ' A stored path is reused only while its file still exists. GetSetting returns "" when
            ' the key has never been written, so that case and a deleted file both fall through to
            ' making a new file.
            If Printing.TempFileN = "" OrElse File.Exists(Printing.TempFileN) = False Then
                ' Path.GetTempFileName creates an empty file in the user's temp folder and returns
                ' its full path, so the file already exists once this line returns.
                Printing.TempFileN = System.IO.Path.GetTempFileName()
                ' If that call yields "" or "0", the file is made by hand instead: a subfolder
                ' under the temp path with a random file name inside it.
                If Printing.TempFileN = "" OrElse Printing.TempFileN = "0" Then
                    Printing.TempFileN = Path.GetTempPath() + "Welsano\"
                    ' CreateDirectory does nothing when the folder already exists, so later
                    ' fallbacks reuse the same folder without failing.
                    Directory.CreateDirectory(Printing.TempFileN)
                    Printing.TempFileN = Printing.TempFileN + Path.GetRandomFileName()
                    ' CreateText makes an empty file and Close releases its handle at once. The
                    ' path then passes the File.Exists check on the next call and can be opened by
                    ' whoever writes to it.
                    File.CreateText(Printing.TempFileN).Close()
                End If
            End If
            '一時ファイル名を保存する
            SaveSetting("solvaNexT", "OPTION", "TEMPPATH", Printing.TempFileN)

            'ファイル名を取得
            Return Printing.TempFileN
        End If


        ' Assigning to the function name sets the result without leaving the function, so every
        ' case falls through to the SeparatePathAndFile call after the Select. For a code with an
        ' empty body or a value that is not listed, this "" is what gets returned.
        fstrGetPathName = ""
        ' Both globals are cleared before any dialog is shown, so they never keep the previous
        ' call's values. They are filled again either after the Select or in the Catch.
        Define.gstrGetPath = ""
        Define.gstrGetFile = ""
        ' Everything from here up to and including the SeparatePathAndFile call is inside the Try,
        ' so an exception in any case or in that call ends in the Catch.
        Try

            ' Load codes show the Open dialog and return a name that the dialog has checked,
            ' except codes 8, 9 and 10, which skip those checks. Save codes show the Save dialog
            ' with an overwrite prompt.
            Select Case intSEL
                Case 0
                    ' Each case sets the title on both dialogs, even though only one of them is
                    ' shown.
                    mdi2020.Instance.CmnDialogOpen.Title = "ファイルを指定"
                    mdi2020.Instance.CmnDialogSave.Title = "ファイルを指定"

                    ' strFilename seeds the dialog's file box; an empty string starts the dialog
                    ' with no name.
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ""
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ""
                    ' A Filter string is made of description|pattern pairs joined by |, and
                    ' FilterIndex counts those pairs from 1.
                    mdi2020.Instance.CmnDialogOpen.Filter = "すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogSave.Filter = "すべてのファイル (*.*)|*.*"

                    ' With these two checks on, the dialog itself refuses a file or folder that
                    ' does not exist, so a non-Cancel result names an existing file.
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい

                    ' Any result other than Cancel is taken as a choice. The dialog is shown
                    ' modal, with the main window as its owner.
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        ' Copying the chosen name into the Save dialog lets a later save that does
                        ' not set its own FileName start from the file just opened.
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else

                        fstrGetPathName = ""

                    End If


                ' Same flow as code 0, but only files with the .idd extension are listed.
                Case 1 '以前のバージョンの時間割データ IDD

                    mdi2020.Instance.CmnDialogOpen.Title = "古いバージョンの時間割データファイルを指定してください"
                    mdi2020.Instance.CmnDialogSave.Title = "古いバージョンの時間割データファイルを指定してください"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".idd"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".idd"

                    mdi2020.Instance.CmnDialogOpen.Filter = "以前の時間割データ (*.idd)|*.idd"

                    mdi2020.Instance.CmnDialogSave.Filter = "以前の時間割データ (*.idd)|*.idd"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい

                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else

                        fstrGetPathName = ""

                    End If
                ' Code 2 loads a timetable file of either newer type; the Open dialog's FileName
                ' must name an existing file.
                Case 2

                    mdi2020.Instance.CmnDialogOpen.Title = "時間割データファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "時間割データファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename
                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".ide"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide"

                    ' The Open dialog's FilterIndex is never set in this function, so it stays at
                    ' its default of 1. The first pair, .idex here, is therefore preselected,
                    ' while DefaultExt ".ide" is used only when a typed name has no extension.
                    mdi2020.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"

                    mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    ' Because CheckFileExists is on, a typed name that does not exist is rejected
                    ' inside the dialog and never reaches this branch.
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else

                        fstrGetPathName = ""

                    End If
                ' Codes 3 and 30 share one body. Code 30 narrows the list to .idex files, while
                ' code 3 first offers a combined .idex/.ide entry, then each type on its own, and
                ' then the older .idd type.
                Case 3, 30  '時間割データの読込

                    mdi2020.Instance.CmnDialogOpen.Title = "時間割データファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "時間割データファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename
                    'ファイルの種類を指定

                    If intSEL = 30 Then
                        '拡張子を制限する

                        mdi2020.Instance.CmnDialogOpen.DefaultExt = ".idex"
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"

                        mdi2020.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex"

                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex"

                    Else

                        'default setup
                        mdi2020.Instance.CmnDialogOpen.DefaultExt = ".ide"
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide"
                        ' With the combined pair first, a folder holding a.idex, b.ide and c.idd
                        ' shows a and b when the dialog opens; c appears only after the user picks
                        ' the last entry.
                        mdi2020.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd"
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd"
                    End If
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい

                    ' Code 30 lists only .idex files. Code 3 may return a name ending in .idex,
                    ' .ide or .idd, so its callers have to handle all three.
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName

                    Else 'Filename is not selected
                        fstrGetPathName = ""

                    End If

                ' Code 4 loads setup data. Besides .idx it also offers .txt and all files, and any
                ' of them must already exist.
                Case 4

                    mdi2020.Instance.CmnDialogOpen.Title = "授業の簡単設定データファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "授業の簡単設定データファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename
                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                    mdi2020.Instance.CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".idx"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".idx"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい

                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName

                    Else

                        fstrGetPathName = ""

                    End If

                ' Code 8 uses the Open dialog with both existence checks turned off, so a name
                ' that does not exist yet comes back exactly as typed.
                Case 8
                    'テキスト（CSV形式）データの入力
                    mdi2020.Instance.CmnDialogOpen.Title = "テキスト（CSV形式）ファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "テキスト（CSV形式）ファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.FilterIndex = 1

                    mdi2020.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv"
                    mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"

                    ' With both checks off, the user can type a new file name as well as pick an
                    ' existing one. A caller that reads the file has to cope with it being
                    ' missing.
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   '上書き確認をする
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        fstrGetPathName = ""    'オープンボックスがキャンセルされた
                    End If


                ' Code 9 defaults to .dat. Its first Open pair shows .dat and .txt files together,
                ' and like code 8 it accepts names that do not exist.
                Case 9
                    '教室データの入出力
                    mdi2020.Instance.CmnDialogOpen.Title = "教室テキストデータファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "教室テキストデータファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".dat"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".dat"

                    mdi2020.Instance.CmnDialogOpen.Filter = "教室テキストデータ (*.dat;*.txt)|*.dat;*.txt|CSV形式データ (*.csv)|*.csv"
                    mdi2020.Instance.CmnDialogSave.Filter = "教室テキストデータ (*.dat)|*.dat|テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   '上書き確認をする

                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        fstrGetPathName = "" 'オープンボックスがキャンセルされた
                    End If

                ' Code 10 follows the same flow as code 8, but its Open filter also lists .dat
                ' files and all files.
                Case 10
                    '先生順テキストデータの入力
                    mdi2020.Instance.CmnDialogOpen.Title = "先生順テキストデータファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "先生順テキストデータファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.FilterIndex = 1

                    mdi2020.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*"
                    mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   '上書き確認をする
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        fstrGetPathName = "" 'オープンボックスがキャンセルされた
                    End If

                ' Code 11 is the only positive code that shows the Save dialog. Only the Save
                ' dialog gets a DefaultExt and a Filter, so a single bitmap pair is offered.
                Case 11 '画像保存

                    mdi2020.Instance.CmnDialogOpen.Title = "保存する画像ファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "保存する画像ファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename
                    'ファイルの種類を指定

                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".bmp"
                    ' Bitmap is the only type listed, so the overwrite prompt and the default
                    ' extension both apply to .bmp names.
                    mdi2020.Instance.CmnDialogSave.Filter = "Bitmap形式画像ファイル (*.bmp)|*.bmp"
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   'check to overwrite file
                    ' When the user accepts, the Save dialog's name is returned directly.
                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        fstrGetPathName = mdi2020.Instance.CmnDialogSave.FileName
                    Else
                        fstrGetPathName = ""
                    End If
                ' Code 13 picks an existing timetable file to combine with, and the Open filter
                ' lists both .idex and .ide.
                Case 13 '時間割ファイルの結合

                    mdi2020.Instance.CmnDialogOpen.Title = "結合する時間割データファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "結合する時間割データファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename
                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".ide"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide"


                    mdi2020.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"

                    ' The Save filter offers only .ide, while the Open filter also lists .idex.
                    mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"


                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    ' Unlike the open cases above, the dialog gets no owner. A cancel returns "".
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        fstrGetPathName = ""
                    End If

                ' Code 14 sets no DefaultExt, so each dialog keeps the extension left by the
                ' previous call. Otherwise it matches code 13, including showing the dialog
                ' without an owner.
                Case 14 '時間割ファイルの連結
                    mdi2020.Instance.CmnDialogOpen.Title = "連結する時間割データファイル名を指定（入力）"
                    mdi2020.Instance.CmnDialogSave.Title = "連結する時間割データファイル名を指定（入力）"

                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    mdi2020.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                    mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"


                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示
                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    If (mdi2020.Instance.CmnDialogOpen.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        fstrGetPathName = ""
                    End If

                ' Code -2 saves timetable data and steers .ide names toward .idex.
                Case -2

                    mdi2020.Instance.CmnDialogOpen.Title = "出力先のファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"

                    ' GetDirectoryName of a bare name such as "plan.ide" is "", and
                    ' Directory.Exists("") is False. InitialDirectory therefore changes only when
                    ' the name carries an existing folder. VB's = treats Nothing as equal to "",
                    ' so a Nothing name is skipped as well.
                    If Not strFilename = "" AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                        mdi2020.Instance.CmnDialogSave.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                    End If
                    If Not strFilename = "" AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                        mdi2020.Instance.CmnDialogOpen.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                    End If
                    '2015/04/10   revised time data save way 　時間割データ(IDE)の保存 - IDEX保存への誘導
                    mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                    ' strFilename is ByRef, so this rewrite also reaches the caller. For example,
                    ' "C:\t\plan.ide" becomes "C:\t\plan.idex" both in the dialog and in the
                    ' caller's variable.
                    If Not strFilename Is Nothing AndAlso Not strFilename = "" AndAlso Path.GetExtension(strFilename) = ".ide" Then

                        strFilename = Path.ChangeExtension(strFilename, ".idex")
                    Else
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"

                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                    End If


                    ' Whichever branch ran above, the Save dialog ends up with DefaultExt .idex
                    ' and FilterIndex 1, which is the .idex pair.
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"
                    mdi2020.Instance.CmnDialogSave.FilterIndex = 1

                    ' The possibly rewritten name seeds both dialogs, so the user sees the .idex
                    ' form of an .ide name.
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    ' OverwritePrompt asks for confirmation before an existing file is chosen. The
                    ' Save dialog's CheckPathExists then rejects a folder that does not exist.
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   'check overwrite file　せっかく作った物を保存消える場合は警告する
                    mdi2020.Instance.CmnDialogSave.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示
                    ' Shown modal to the main window; any result other than Cancel is accepted.
                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName

                    Else 'オープンボックスがキャンセルされた

                        fstrGetPathName = ""

                    End If


                ' Code -20 keeps the caller's extension instead of converting it. An .ide name
                ' gets an .ide-only filter, any other name gets an .idex-only filter, and
                ' strFilename is never changed.
                Case -20
                    '2015/04/10   revised time data save way 　時間割データ(IDE)の保存 - IDEX保存への誘導
                    mdi2020.Instance.CmnDialogOpen.Title = "出力先のファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"
                    ' Unlike code -2, the name goes into the dialogs before the filter is chosen
                    ' and is never rewritten, so "plan.ide" is offered as it stands.
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    If Not strFilename = "" AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                        mdi2020.Instance.CmnDialogSave.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                    End If
                    If Not strFilename = "" AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                        mdi2020.Instance.CmnDialogOpen.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                    End If

                    ' Both branches below replace this two-pair filter, so the dialog always shows
                    ' a single pair.
                    mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                    '2015/04/09 idex file is the default to accept
                    'ファイルの種類を指定
                    If Not strFilename Is Nothing AndAlso Not strFilename = "" AndAlso Path.GetExtension(strFilename) = ".ide" Then

                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide"
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1

                    Else
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex"

                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                    End If
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   'check overwrite file　せっかく作った物を保存消える場合は警告する
                    mdi2020.Instance.CmnDialogSave.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示
                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else 'オープンボックスがキャンセルされた
                        fstrGetPathName = ""
                    End If

                ' Code -4 saves setup data as .idx only, and the Save dialog asks before it
                ' overwrites.
                Case -4
                    mdi2020.Instance.CmnDialogOpen.Title = "出力先のファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.Filter = "授業簡単設定データ (*.idx)|*.idx"
                    mdi2020.Instance.CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx"

                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".idx"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".idx"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   '上書き確認をする
                    ' With OverwritePrompt on, picking an existing .idx file asks for confirmation
                    ' before the dialog returns.
                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else 'オープンボックスがキャンセルされた
                        fstrGetPathName = ""
                    End If
                ' Code -8 saves text output. FilterIndex 1 preselects .txt, so a name typed as
                ' "report" with that pair selected comes back ending in .txt.
                Case -8
                    'ファイル名を指定できるように変更 20080923
                    mdi2020.Instance.CmnDialogOpen.Title = "出力先のテキストファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "出力先のテキストファイル名を指定"
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.FilterIndex = 1

                    mdi2020.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                    mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   '2000/12/08 check overwrite file　せっかく作った物を保存消える場合は警告する

                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        'オープンボックスがキャンセルされた
                        fstrGetPathName = ""
                    End If

                ' Code -10 repeats the flow of code -8 with its own title, for teacher-order text
                ' output.
                Case -10
                    'ファイル名を指定できるように変更 20080923
                    mdi2020.Instance.CmnDialogOpen.Title = "出力先の先生順テキストデータファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "出力先の先生順テキストデータファイル名を指定"
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt"
                    mdi2020.Instance.CmnDialogSave.FilterIndex = 1

                    mdi2020.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                    mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   'check overwrite file 上書き絶対確認

                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        'オープンボックスがキャンセルされた
                        fstrGetPathName = ""
                    End If
                ' Code -12 picks the target name for split output. The caller's extension only
                ' chooses the preselected pair: ".ide" selects pair 2, and anything else,
                ' including "" or Nothing, selects pair 1 (.idex).
                Case -12  '　時間割データの分割保存
                    '2015/04/09 idex first
                    mdi2020.Instance.CmnDialogOpen.Title = "分割して出力する先のファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "分割して出力する先のファイル名を指定"
                    'ファイルの種類を指定　
                    mdi2020.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                    mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                    If Not strFilename Is Nothing AndAlso Not strFilename = "" AndAlso Path.GetExtension(strFilename) = ".ide" Then
                        ' GetExtension returns ".ide" here, so DefaultExt becomes ".ide" and
                        ' matches pair 2.
                        mdi2020.Instance.CmnDialogSave.DefaultExt = Path.GetExtension(strFilename)
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 2
                    Else
                        'default setup for idex file extension at 2015/04/07 new default time data file
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                    End If

                    ' Only the Save dialog is shown in this case, and it is shown without an owner
                    ' window.
                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False   '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = True   'ファイル名は既存のファイルを指定しなければならない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = True   '存在しないパスが指定された場合、警告を表示
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   '上書き確認をする
                    ' 対話ボックスを表示する
                    ' FileName is not set in this case, so the Save dialog starts with the name
                    ' left by the previous call, and strFilename only chooses the filter. A cancel
                    ' returns "".
                    If (mdi2020.Instance.CmnDialogSave.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel) Then
                        ' When the user accepts, the Save dialog's name is returned directly.
                        fstrGetPathName = mdi2020.Instance.CmnDialogSave.FileName
                    Else
                        fstrGetPathName = ""
                    End If

                ' Code -16 saves HTML output, and .html is both the first pair and the default
                ' extension.
                Case -16
                    'Web用時間割書式の保存

                    mdi2020.Instance.CmnDialogOpen.Title = "出力先のHTMLファイル名を指定"
                    mdi2020.Instance.CmnDialogSave.Title = "出力先のHTMLファイル名を指定"
                    mdi2020.Instance.CmnDialogOpen.FileName = strFilename
                    mdi2020.Instance.CmnDialogSave.FileName = strFilename

                    'ファイルの種類を指定
                    mdi2020.Instance.CmnDialogOpen.DefaultExt = ".html"
                    mdi2020.Instance.CmnDialogSave.DefaultExt = ".html"

                    mdi2020.Instance.CmnDialogOpen.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*"
                    mdi2020.Instance.CmnDialogSave.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*"

                    mdi2020.Instance.CmnDialogOpen.CheckFileExists = False  'ファイル名は既存のファイルを指定しなければならない FALSE しない
                    mdi2020.Instance.CmnDialogOpen.CheckPathExists = False  '存在しないパスが指定された場合、警告を表示 FALSE しない

                    mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False     '読み取り専用は外した物にしたい
                    mdi2020.Instance.CmnDialogSave.OverwritePrompt = True   'check overwrite file　せっかく作った物を保存消える場合は警告する
                    If (mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel) Then
                        mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                        fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                    Else
                        'オープンボックスがキャンセルされた
                        fstrGetPathName = ""
                    End If


                ' These negative codes and the positive codes 5, 6, 7 and 12 have empty bodies. No
                ' dialog appears and the result stays "".
                Case -19

                Case -18

                Case -17

                Case -15

                Case -14

                Case -13

                Case -11

                Case -9

                Case -7

                Case -6

                Case -5

                Case -3

                Case -1

                Case 5

                Case 6

                Case 7

                Case 12

            End Select

            ' Runs after every case, including a cancel, the codes with no body and values not
            ' listed, and always reads the Open dialog's FileName. This is why most save cases
            ' copy the chosen name back into CmnDialogOpen.FileName (codes 11 and -12 do not).
            SeparatePathAndFile(mdi2020.Instance.CmnDialogOpen.FileName, Define.gstrGetPath, Define.gstrGetFile)

        Catch ex As Exception
            ' An exception raised inside the Try ends here. The path global falls back to the
            ' current directory, the file global takes strFilename as it now stands (possibly
            ' rewritten by code -2), and "" is returned.
            Define.gstrGetPath = CurDir()
            Define.gstrGetFile = strFilename
            fstrGetPathName = ""
        End Try

    End Function

End Module
