''' <summary>
''' Holds three program-wide PrinterTableEntry arrays, each Nothing until assigned or ReDim'd.
''' </summary>
Module basLogging

    Public WKPrnTable() As Printing.PrinterTableEntry '印刷するテーブルデータ
    Public WKPrnTableC() As Printing.PrinterTableEntry '印刷するテーブルデータ
    Public WKPrnTableT() As Printing.PrinterTableEntry '印刷するテーブルデータ

End Module
