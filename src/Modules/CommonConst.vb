'共通定数
Module CommonConst
    Public Const usZMAX As Integer = 33         '授業１件のスロット配列の要素数 (0..32)
    Public Const GintNEN_MAX As Integer = 15    '「ほか」の前の最後の学年番号 (gstrNEN)
    Public Const gintDayMAX As Integer = 14     '曜日表の最小の上限 (gstrDay 0..14)
    Public Const gintHourMAX As Integer = 16    '時限表の最小の上限 (gstrHour 0..16)
    Public Const gintNKJHMAX As Integer = 10    '１コマに置ける授業数の初期上限
End Module
