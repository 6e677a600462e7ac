<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'テストの下準備: 設定の置き場を空にして、表を初期状態に戻す
Friend Module TestSupport

    ''' <summary>
    ''' Holds the running answer timers so Fresh and AnswerNext can dispose of them. A leftover
    ''' timer would close the modal boxes of a later test.
    ''' </summary>
    Private timers As New List(Of Timer)

    Friend Sub Fresh(Optional ByVal intDay As Integer = 5, Optional ByVal intHour As Integer = 6)
        StopAnswering()
        ' This is the folder of Mono's file-backed registry where SaveSetting keeps this program's
        ' settings. Deleting it starts each test with none saved.
        Dim reg As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "registry", "CurrentUser", "software", "vb and vba program settings", "solvanext")
        If Directory.Exists(reg) Then Directory.Delete(reg, True)
        gintDay = intDay
        gintHour = intHour
        gintKihon = Nothing : gintMASK = Nothing : TenaWK1 = Nothing : Tenawk2 = Nothing : TenaARI = Nothing
        subInitTBL()
        ' These are set again after subInitTBL so the requested day and hour hold whatever the
        ' initialisation assigns.
        gintDay = intDay
        gintHour = intHour
        For Each f As Form In mdi2020.Instance.MdiChildren
            f.Close()
        Next
    End Sub

    Friend Sub StopAnswering()
        timers.ForEach(Sub(t) t.Dispose())
        timers.Clear()
    End Sub

    'これから開くモーダルの箱をすべて result で閉じ (OK は既定のボタンを押す)、その題名を返す
    Friend Function AnswerNext(ByVal result As DialogResult) As List(Of String)
        StopAnswering()
        Dim titles As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' A Windows Forms timer ticks through the message loop that a modal
                               ' ShowDialog runs, so this handler reaches the open modal box while
                               ' the caller is still blocked.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If f.Modal Then
                                       titles.Add(f.Text)
                                       If result = DialogResult.OK AndAlso f.AcceptButton IsNot Nothing Then
                                           f.AcceptButton.PerformClick()
                                       Else
                                           f.DialogResult = result
                                       End If
                                   End If
                               Next
                           End Sub
        timers.Add(t)
        t.Start()
        Return titles
    End Function

End Module
