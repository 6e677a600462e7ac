'手直し
Module TENAOSI

    '手直し表の１件 (授業スロット１つ)
    Public Structure TenaTBL
        ''' <summary>
        ''' Lesson number. frmTenav3 treats it as a JUGYO index when intHOPT is below 29 and as a
        ''' Sentaku index otherwise.
        ''' </summary>
        Dim intNum As Integer
        Dim intKnum As Integer
        Dim intHOPT As Integer
    End Structure

    Public TenaWK1 As NameTable
    Public Tenawk2 As NameTable
    Public TenaARI As NameTable
    Public TenatblV_Kanren() As TenaTBL
    Public TenatblV_Shitei() As TenaTBL     '指定した手直し表
    Public TenaFLG As Integer
    Public TenaAflg As Integer
    Public TenaVFLGC, TenaVFLGR, TenaVFLGL, TenaVFLGT As Integer

    '指定した手直し表を空にする
    Public Sub RefreshTenatblV_Shitei()
        ' Leaves only element 0, holding default values.
        ReDim TenatblV_Shitei(0)
    End Sub

End Module
