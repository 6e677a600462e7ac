<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class mdi2020
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As MenuStrip
    Friend WithEvents menuFile As ToolStripMenuItem
    Friend WithEvents menuShinki As ToolStripMenuItem
    Friend WithEvents menuOpen As ToolStripMenuItem
    Friend WithEvents menuSave As ToolStripMenuItem
    Friend WithEvents menuSaveAs As ToolStripMenuItem
    Friend WithEvents menuSaveAuto As ToolStripMenuItem
    Friend WithEvents menuInsatuS As ToolStripMenuItem
    Friend WithEvents menuTEXTS As ToolStripMenuItem
    Friend WithEvents menuhtmlS As ToolStripMenuItem
    Friend WithEvents MRecent As ToolStripMenuItem
    Friend WithEvents menuEnd As ToolStripMenuItem
    Friend WithEvents menuSettei As ToolStripMenuItem
    Friend WithEvents menuITIRAN0 As ToolStripMenuItem
    Friend WithEvents menuShiteiITIRAN As ToolStripMenuItem
    Friend WithEvents menuShiteiNo1 As ToolStripMenuItem
    Friend WithEvents menuShiteiNo2 As ToolStripMenuItem
    Friend WithEvents menuShiteiNo3 As ToolStripMenuItem
    Friend WithEvents menuShiteiNo4 As ToolStripMenuItem
    Friend WithEvents menuOptionSP As ToolStripMenuItem
    Friend WithEvents menuSjyugyoA As ToolStripMenuItem
    Friend WithEvents menuHAZUSHIDH As ToolStripMenuItem
    Friend WithEvents menuMake As ToolStripMenuItem
    Friend WithEvents menuKantanG As ToolStripMenuItem
    Friend WithEvents menuJSJs As ToolStripMenuItem
    Friend WithEvents menuTools As ToolStripMenuItem
    Friend WithEvents ToolsTohgoh As ToolStripMenuItem
    Friend WithEvents MenuHanZen As ToolStripMenuItem
    Friend WithEvents menuItte As ToolStripMenuItem
    Friend WithEvents menuItteModosi As ToolStripMenuItem
    Friend WithEvents menuIttecls As ToolStripMenuItem
    Friend WithEvents menuItteLittle As ToolStripMenuItem
    Friend WithEvents menuItteNot As ToolStripMenuItem
    Friend WithEvents menuItteView As ToolStripMenuItem
    Friend WithEvents menuItteViewAll As ToolStripMenuItem
    Friend WithEvents window As ToolStripMenuItem
    Friend WithEvents Pop1 As ContextMenuStrip
    Friend WithEvents pop1Kakikae As ToolStripMenuItem
    Friend WithEvents Pop1komaDel As ToolStripMenuItem
    Friend WithEvents Pop1komaAdd As ToolStripMenuItem
    Friend WithEvents pop1HuriSeigen As ToolStripMenuItem
    Friend WithEvents pop1HuriSeigenK As ToolStripMenuItem
    Friend WithEvents Pop2 As ContextMenuStrip
    Friend WithEvents pop2Kakikae As ToolStripMenuItem
    Friend WithEvents pop2komaDel As ToolStripMenuItem
    Friend WithEvents Pop2komaAdd As ToolStripMenuItem
    Friend WithEvents PopC As ContextMenuStrip
    Friend WithEvents popCCUT As ToolStripMenuItem
    Friend WithEvents popCPASTE As ToolStripMenuItem
    Friend WithEvents popCINS As ToolStripMenuItem
    Friend WithEvents CmnDialogOpen As OpenFileDialog
    Friend WithEvents CmnDialogSave As SaveFileDialog

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        MainMenu1 = New MenuStrip()
        menuFile = New ToolStripMenuItem("ファイル(&F)")
        menuShinki = New ToolStripMenuItem("新規作成(&N)")
        menuOpen = New ToolStripMenuItem("開く(&O)...")
        menuSave = New ToolStripMenuItem("上書き保存(&S)")
        menuSaveAs = New ToolStripMenuItem("名前を付けて保存(&A)...")
        menuSaveAuto = New ToolStripMenuItem("自動バックアップに保存")
        menuInsatuS = New ToolStripMenuItem("印刷(&P)...")
        menuTEXTS = New ToolStripMenuItem("テキスト出力...")
        menuhtmlS = New ToolStripMenuItem("Web用時間割の出力...")
        MRecent = New ToolStripMenuItem("（最近使ったファイルはありません）")
        menuEnd = New ToolStripMenuItem("終了(&X)")
        menuSettei = New ToolStripMenuItem("設定と表示(&E)")
        menuITIRAN0 = New ToolStripMenuItem("一覧表示")
        menuShiteiITIRAN = New ToolStripMenuItem("指定時間割の一覧")
        menuShiteiNo1 = New ToolStripMenuItem("指定時間割１")
        menuShiteiNo2 = New ToolStripMenuItem("指定時間割２")
        menuShiteiNo3 = New ToolStripMenuItem("指定時間割３")
        menuShiteiNo4 = New ToolStripMenuItem("指定時間割４")
        menuOptionSP = New ToolStripMenuItem("特別オプション")
        menuSjyugyoA = New ToolStripMenuItem("選択合同展開ＴＴ授業の一覧")
        menuHAZUSHIDH = New ToolStripMenuItem("曜日時限から外す")
        menuMake = New ToolStripMenuItem("時間割作成(&M)")
        menuKantanG = New ToolStripMenuItem("授業の簡単設定")
        menuJSJs = New ToolStripMenuItem("授業時数の集計")
        menuTools = New ToolStripMenuItem("ツール(&T)")
        ToolsTohgoh = New ToolStripMenuItem("時間割ファイルの統合")
        MenuHanZen = New ToolStripMenuItem("半角・全角の変換")
        menuItte = New ToolStripMenuItem("一手戻し(&U)")
        menuItteModosi = New ToolStripMenuItem("一手戻す")
        menuIttecls = New ToolStripMenuItem("記録を消す")
        menuItteLittle = New ToolStripMenuItem("少なく記録する")
        menuItteNot = New ToolStripMenuItem("記録しない")
        menuItteView = New ToolStripMenuItem("戻した手を表示")
        menuItteViewAll = New ToolStripMenuItem("戻した手をすべて表示")
        window = New ToolStripMenuItem("ウィンドウ(&W)")
        Pop1 = New ContextMenuStrip(components)
        pop1Kakikae = New ToolStripMenuItem("書き換え")
        Pop1komaDel = New ToolStripMenuItem("コマを削除")
        Pop1komaAdd = New ToolStripMenuItem("コマを追加")
        pop1HuriSeigen = New ToolStripMenuItem("振り分けの制限")
        pop1HuriSeigenK = New ToolStripMenuItem("振り分けの制限の解除")
        Pop2 = New ContextMenuStrip(components)
        pop2Kakikae = New ToolStripMenuItem("書き換え")
        pop2komaDel = New ToolStripMenuItem("コマを削除")
        Pop2komaAdd = New ToolStripMenuItem("コマを追加")
        PopC = New ContextMenuStrip(components)
        popCCUT = New ToolStripMenuItem("切り取り")
        popCPASTE = New ToolStripMenuItem("貼り付け")
        popCINS = New ToolStripMenuItem("新規挿入")
        CmnDialogOpen = New OpenFileDialog()
        CmnDialogSave = New SaveFileDialog()
        MainMenu1.SuspendLayout()
        SuspendLayout()
        '
        ' menuFile: 0-10 は固定の項目、最近使ったファイルは 11 から、最後は終了
        '
        menuFile.DropDownItems.AddRange(New ToolStripItem() {menuShinki, menuOpen, New ToolStripSeparator(), menuSave, menuSaveAs, menuSaveAuto, New ToolStripSeparator(), menuInsatuS, menuTEXTS, menuhtmlS, MRecent, menuEnd})
        menuFile.Name = "menuFile"
        menuSettei.DropDownItems.AddRange(New ToolStripItem() {menuITIRAN0, menuShiteiITIRAN, menuShiteiNo1, menuShiteiNo2, menuShiteiNo3, menuShiteiNo4, menuSjyugyoA, menuHAZUSHIDH, menuOptionSP})
        menuMake.DropDownItems.AddRange(New ToolStripItem() {menuKantanG, menuJSJs})
        menuTools.DropDownItems.AddRange(New ToolStripItem() {ToolsTohgoh, MenuHanZen})
        menuItte.DropDownItems.AddRange(New ToolStripItem() {menuItteModosi, menuIttecls, New ToolStripSeparator(), menuItteLittle, menuItteNot, New ToolStripSeparator(), menuItteView, menuItteViewAll})
        MainMenu1.Items.AddRange(New ToolStripItem() {menuFile, menuItte, menuSettei, menuMake, menuTools, window})
        MainMenu1.MdiWindowListItem = window
        MainMenu1.Name = "MainMenu1"
        Pop1.Items.AddRange(New ToolStripItem() {pop1Kakikae, Pop1komaDel, Pop1komaAdd, pop1HuriSeigen, pop1HuriSeigenK})
        Pop2.Items.AddRange(New ToolStripItem() {pop2Kakikae, pop2komaDel, Pop2komaAdd})
        PopC.Items.AddRange(New ToolStripItem() {popCCUT, popCPASTE, popCINS})
        '
        ' mdi2020
        '
        ClientSize = New System.Drawing.Size(1024, 700)
        Controls.Add(MainMenu1)
        IsMdiContainer = True
        MainMenuStrip = MainMenu1
        Name = "mdi2020"
        Text = "時間割"
        MainMenu1.ResumeLayout(False)
        MainMenu1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()

    End Sub

End Class
