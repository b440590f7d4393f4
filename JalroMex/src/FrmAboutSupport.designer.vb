<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAboutSupport
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAboutSupport))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelLicense = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonOpenActivator = New System.Windows.Forms.Button()
        Me.ButtonLicenseRelease = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 96)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "サポートはご購入後１年間です。サポート期間終了後は、次のバージョンをご購入下さいますと、またご購入後１年間サポ" & _
    "ートが受けられるようになります。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "サポートをお受けいただくにあた" & _
    "り、事前に製品内ユーザ登録はがきをご投函ください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "メールにてidex" & _
    "ファイルなどのデータをお送りいただけますと、より具体的なサポートができます。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "お使いのライセンスキー："
        '
        'LabelLicense
        '
        Me.LabelLicense.AutoSize = True
        Me.LabelLicense.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLicense.Location = New System.Drawing.Point(130, 115)
        Me.LabelLicense.Name = "LabelLicense"
        Me.LabelLicense.Size = New System.Drawing.Size(43, 15)
        Me.LabelLicense.TabIndex = 2
        Me.LabelLicense.Text = "0000"
        Me.ToolTip1.SetToolTip(Me.LabelLicense, "ライセンスキー流出防止のため、一部のみが表示されています。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ライセンスキーの詳細は、" & _
        "製品同梱のライセンス証書をご覧ください。")
        '
        'ButtonOpenActivator
        '
        Me.ButtonOpenActivator.Location = New System.Drawing.Point(133, 156)
        Me.ButtonOpenActivator.Name = "ButtonOpenActivator"
        Me.ButtonOpenActivator.Size = New System.Drawing.Size(196, 23)
        Me.ButtonOpenActivator.TabIndex = 3
        Me.ButtonOpenActivator.Text = "ライセンスの管理画面を起動"
        Me.ButtonOpenActivator.UseVisualStyleBackColor = True
        Me.ButtonOpenActivator.Visible = False
        '
        'ButtonLicenseRelease
        '
        Me.ButtonLicenseRelease.Location = New System.Drawing.Point(133, 204)
        Me.ButtonLicenseRelease.Name = "ButtonLicenseRelease"
        Me.ButtonLicenseRelease.Size = New System.Drawing.Size(196, 23)
        Me.ButtonLicenseRelease.TabIndex = 4
        Me.ButtonLicenseRelease.Text = "このライセンスキーの使用を解除する"
        Me.ToolTip1.SetToolTip(Me.ButtonLicenseRelease, "このパソコンで使用しているライセンスキーを解除し、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "他のパソコンで使えるようにします" & _
        "。")
        Me.ButtonLicenseRelease.UseVisualStyleBackColor = True
        '
        'FrmAboutSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(371, 272)
        Me.Controls.Add(Me.ButtonLicenseRelease)
        Me.Controls.Add(Me.ButtonOpenActivator)
        Me.Controls.Add(Me.LabelLicense)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmAboutSupport"
        Me.Text = "サポートとライセンスについて"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelLicense As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonOpenActivator As System.Windows.Forms.Button
    Friend WithEvents ButtonLicenseRelease As System.Windows.Forms.Button
End Class
