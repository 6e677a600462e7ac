'印刷とテキスト出力
Module Printing

    '印刷するテーブルの１行
    Public Structure PrinterTableEntry
        Dim strText As String
    End Structure

    ''' <summary>
    ''' Shared drawing tools and print flags with no initial value here, so the brush and pen start
    ''' as Nothing.
    ''' </summary>
    Public PBrush As Brush
    Public PPen As Pen
    Public GBolTextFile As Boolean      'False: ダイアログを出さず一時ファイルに出力
    Public TempFileN As String          '一時ファイル名
    Public gintOBIFLG As Integer
    Public gintNIDOBI As Integer
    Public printErr, printErr2, printEnd As String

End Module
