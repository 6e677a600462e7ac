'スタブ: 製品元のライセンス確認サービスの代わり。確認できないので、いつも「登録されていない」(0) を返す。
Module LicenceServer

    ''' <summary>
    ''' All five arguments are ignored, and the result never depends on them.
    ''' </summary>
    Public Function fintLicenceVerify(ByVal strUserID As String, ByVal strUserName As String, ByVal strUserCName As String, ByVal strLicence As String, ByVal intUsers As Integer) As Integer
        Return 0
    End Function

End Module
