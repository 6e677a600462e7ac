'利用者の登録
Module Rijyoh

    ''' <summary>
    ''' セットアップが書いた登録を読み、ライセンスの確認に渡す。0 = 登録されていない。
    ''' </summary>
    Public Function LicRegCheck() As Integer
        ' GetSetting reads each value saved under the program's USER section. A missing value
        ' gives the default shown.
        gstrUserID = GetSetting("solvaNexT", "USER", "UserID", "")
        gstrUserName = GetSetting("solvaNexT", "USER", "UserName", "")
        gstrUserCName = GetSetting("solvaNexT", "USER", "UserCName", "")
        GStrUSERLicence = GetSetting("solvaNexT", "USER", "Licence", "")
        ' Val takes the leading number, so text that is not a number counts as 0 users.
        gintUsers = CInt(Val(GetSetting("solvaNexT", "USER", "Users", "0")))
        Return fintLicenceVerify(gstrUserID, gstrUserName, gstrUserCName, GStrUSERLicence, gintUsers)
    End Function

End Module
