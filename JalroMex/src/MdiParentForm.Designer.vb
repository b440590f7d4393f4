<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MdiParentForm
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        menuFile.DropDownItems.AddRange(New ToolStripItem() {menuShinki, menuOpen, New ToolStripSeparator, menuSave, menuSaveAs, menuSaveAuto, New ToolStripSeparator, menuInsatuS, menuTEXTS, menuhtmlS, MRecent, menuEnd})
        menuItte.DropDownItems.AddRange(New ToolStripItem() {menuItteModosi, menuIttecls, menuItteLittle, menuItteNot, menuItteView, menuItteViewAll})
        menuSettei.DropDownItems.AddRange(New ToolStripItem() {menuOptionSP, menuSjyugyoA, menuHAZUSHIDH, menuKantanG, menuJSJs, ToolsTohgoh, MenuHanZen})
        MainMenu1.Items.AddRange(New ToolStripItem() {menuFile, menuItte, menuSettei, menuTools, menuITIRAN0, menuMake, window})
        pop1.Items.AddRange(New ToolStripItem() {pop1Kakikae, Pop1komaDel, Pop1komaAdd, pop1HuriSeigen, pop1HuriSeigenK})
        pop2.Items.AddRange(New ToolStripItem() {pop2Kakikae, pop2komaDel, Pop2komaAdd})
        popC.Items.AddRange(New ToolStripItem() {popCCUT, popCPASTE, popCINS})
        MainMenu1.MdiWindowListItem = window
        Me.MainMenuStrip = MainMenu1
        Me.Controls.Add(MainMenu1)
        Me.IsMdiContainer = True
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.Name = "mdi2020"
        Me.Text = "さくらのＡＩ時間割 2023 Pro 体験版"
    End Sub

    Friend WithEvents menuShinki As New ToolStripMenuItem("新規作成(&N)")
    Friend WithEvents menuOpen As New ToolStripMenuItem("開く(&O)...")
    Friend WithEvents menuSave As New ToolStripMenuItem("上書き保存(&S)")
    Friend WithEvents menuSaveAs As New ToolStripMenuItem("名前を付けて保存(&A)...")
    Friend WithEvents menuSaveAuto As New ToolStripMenuItem("自動保存(&U)")
    Friend WithEvents menuInsatuS As New ToolStripMenuItem("印刷(&P)...")
    Friend WithEvents menuTEXTS As New ToolStripMenuItem("テキスト出力(&T)...")
    Friend WithEvents menuhtmlS As New ToolStripMenuItem("HTML出力(&H)...")
    Friend WithEvents MRecent As New ToolStripMenuItem("最近使ったファイル")
    Friend WithEvents menuEnd As New ToolStripMenuItem("終了(&X)")
    Friend WithEvents menuFile As New ToolStripMenuItem("ファイル(&F)")
    Friend WithEvents menuItteModosi As New ToolStripMenuItem("元に戻す(&U)")
    Friend WithEvents menuIttecls As New ToolStripMenuItem("履歴の消去")
    Friend WithEvents menuItteLittle As New ToolStripMenuItem("少しだけ記録")
    Friend WithEvents menuItteNot As New ToolStripMenuItem("記録しない")
    Friend WithEvents menuItteView As New ToolStripMenuItem("記録数を表示")
    Friend WithEvents menuItteViewAll As New ToolStripMenuItem("すべて表示")
    Friend WithEvents menuItte As New ToolStripMenuItem("元に戻す(&E)")
    Friend WithEvents menuOptionSP As New ToolStripMenuItem("特別オプション")
    Friend WithEvents menuSjyugyoA As New ToolStripMenuItem("選択授業の一括設定")
    Friend WithEvents menuHAZUSHIDH As New ToolStripMenuItem("曜日時限から外す")
    Friend WithEvents menuKantanG As New ToolStripMenuItem("簡単設定")
    Friend WithEvents menuJSJs As New ToolStripMenuItem("授業と選択授業の変換")
    Friend WithEvents ToolsTohgoh As New ToolStripMenuItem("統合")
    Friend WithEvents MenuHanZen As New ToolStripMenuItem("半角全角変換")
    Friend WithEvents menuSettei As New ToolStripMenuItem("設定と表示(&S)")
    Friend WithEvents menuTools As New ToolStripMenuItem("ツール(&T)")
    Friend WithEvents menuITIRAN0 As New ToolStripMenuItem("一覧(&L)")
    Friend WithEvents menuMake As New ToolStripMenuItem("時間割作成(&M)")
    Friend WithEvents window As New ToolStripMenuItem("ウィンドウ(&W)")
    Friend WithEvents pop1Kakikae As New ToolStripMenuItem("書き換え")
    Friend WithEvents Pop1komaDel As New ToolStripMenuItem("コマ削除")
    Friend WithEvents Pop1komaAdd As New ToolStripMenuItem("コマ追加")
    Friend WithEvents pop1HuriSeigen As New ToolStripMenuItem("振替制限")
    Friend WithEvents pop1HuriSeigenK As New ToolStripMenuItem("振替制限の解除")
    Friend WithEvents pop2Kakikae As New ToolStripMenuItem("書き換え")
    Friend WithEvents pop2komaDel As New ToolStripMenuItem("コマ削除")
    Friend WithEvents Pop2komaAdd As New ToolStripMenuItem("コマ追加")
    Friend WithEvents popCCUT As New ToolStripMenuItem("切り取り")
    Friend WithEvents popCPASTE As New ToolStripMenuItem("貼り付け")
    Friend WithEvents popCINS As New ToolStripMenuItem("新規挿入")
    Friend WithEvents MainMenu1 As New MenuStrip
    Friend WithEvents pop1 As New ContextMenuStrip, pop2 As New ContextMenuStrip, popC As New ContextMenuStrip
    Friend WithEvents CmnDialogOpen As New OpenFileDialog
    Friend WithEvents CmnDialogSave As New SaveFileDialog
End Class
