''' <summary>
''' Checks how start-up reads the saved settings and how the chain of guide messages behaves. Each
''' test first empties the settings store and resets the tables through Fresh.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub RegistrationIsRefusedAndOptionsAreRead()
        Fresh()
        '登録の値を何と書いても、登録は通らない
        SaveSetting("solvaNexT", "USER", "UserID", "A001")
        SaveSetting("solvaNexT", "USER", "UserName", "学校")
        SaveSetting("solvaNexT", "USER", "UserCName", "校長")
        SaveSetting("solvaNexT", "USER", "Licence", "0000-0000-0000")
        SaveSetting("solvaNexT", "USER", "Users", "5")
        SaveSetting("solvaNexT", "OPTION", "SIKO", "7")
        Assert.Equal(0, fiRegCheck())
        Assert.Equal("A001", gstrUserID)
        Assert.Equal(5, gintUsers)
        Assert.Equal(7, gintSIKO)
    End Sub

    <Fact>
    Public Sub GuideMessageIsAnswered()
        Fresh()
        gintGuideFLG = 2 : gintGuideNum = 0
        gstrGuideMES(1) = "一" : gstrGuideMES(2) = "二"
        ' The answering timer has to start before subGuideMES, whose modal boxes block this
        ' thread. One box is expected for each message slot filled above.
        Dim titles = AnswerNext(DialogResult.OK)
        subGuideMES()
        Assert.Equal(New String() {"ガイドメッセージ(続きあり)", "ガイドメッセージ"}, titles.ToArray)
        Assert.Equal(0, gintGuideFLG)
    End Sub

End Class
