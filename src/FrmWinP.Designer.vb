<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmWinP
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナーで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents TopMrg As System.Windows.Forms.Label
#End Region
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents 印刷設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPageSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRatio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreenRatio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPaperRatio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPrinting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LeftMrg As System.Windows.Forms.Label
    Friend WithEvents BtmMrg As System.Windows.Forms.Label
    Friend WithEvents RightMrg As System.Windows.Forms.Label
    Friend WithEvents LandscapeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents RatioCheck As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWinP))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.PrintButton = New System.Windows.Forms.Button()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.印刷設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPageSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRatio = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreenRatio = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPaperRatio = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPrinting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.RatioCheck = New System.Windows.Forms.CheckBox()
        Me.LandscapeCheck = New System.Windows.Forms.CheckBox()
        Me.RightMrg = New System.Windows.Forms.Label()
        Me.BtmMrg = New System.Windows.Forms.Label()
        Me.LeftMrg = New System.Windows.Forms.Label()
        Me.TopMrg = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrintButton
        '
        Me.PrintButton.BackColor = System.Drawing.SystemColors.Control
        Me.PrintButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrintButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrintButton.Location = New System.Drawing.Point(5, 30)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrintButton.Size = New System.Drawing.Size(64, 24)
        Me.PrintButton.TabIndex = 0
        Me.PrintButton.Text = "印刷"
        Me.PrintButton.UseVisualStyleBackColor = False
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.印刷設定ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(74, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        '印刷設定ToolStripMenuItem
        '
        Me.印刷設定ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPageSetup, Me.MenuRatio, Me.MenuPrintPreview, Me.MenuPrinting, Me.ToolStripSeparator1, Me.MenuEnd})
        Me.印刷設定ToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.印刷設定ToolStripMenuItem.Name = "印刷設定ToolStripMenuItem"
        Me.印刷設定ToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.印刷設定ToolStripMenuItem.Text = "印刷設定"
        '
        'MenuPageSetup
        '
        Me.MenuPageSetup.Image = My.Resources.Resources.Icon01
        Me.MenuPageSetup.Name = "MenuPageSetup"
        Me.MenuPageSetup.ShortcutKeyDisplayString = "Ctrl+S"
        Me.MenuPageSetup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MenuPageSetup.Size = New System.Drawing.Size(192, 22)
        Me.MenuPageSetup.Text = "ページ設定(&S)"
        '
        'MenuRatio
        '
        Me.MenuRatio.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuScreenRatio, Me.MenuPaperRatio})
        Me.MenuRatio.Image = My.Resources.Resources.Icon02
        Me.MenuRatio.Name = "MenuRatio"
        Me.MenuRatio.ShortcutKeyDisplayString = "Alt+R"
        Me.MenuRatio.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.MenuRatio.Size = New System.Drawing.Size(192, 22)
        Me.MenuRatio.Text = "出力方式(&R)"
        '
        'MenuScreenRatio
        '
        Me.MenuScreenRatio.Checked = True
        Me.MenuScreenRatio.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MenuScreenRatio.Name = "MenuScreenRatio"
        Me.MenuScreenRatio.Size = New System.Drawing.Size(168, 22)
        Me.MenuScreenRatio.Text = "画面比率に合わせる"
        '
        'MenuPaperRatio
        '
        Me.MenuPaperRatio.Name = "MenuPaperRatio"
        Me.MenuPaperRatio.Size = New System.Drawing.Size(168, 22)
        Me.MenuPaperRatio.Text = "用紙比率に合わせる"
        '
        'MenuPrintPreview
        '
        Me.MenuPrintPreview.Image = My.Resources.Resources.Icon03
        Me.MenuPrintPreview.Name = "MenuPrintPreview"
        Me.MenuPrintPreview.ShortcutKeyDisplayString = "Ctrl+V"
        Me.MenuPrintPreview.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.MenuPrintPreview.Size = New System.Drawing.Size(192, 22)
        Me.MenuPrintPreview.Text = "印刷プレビュー(&V)"
        '
        'MenuPrinting
        '
        Me.MenuPrinting.Image = My.Resources.Resources.Icon04
        Me.MenuPrinting.Name = "MenuPrinting"
        Me.MenuPrinting.ShortcutKeyDisplayString = "Ctrl+P"
        Me.MenuPrinting.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.MenuPrinting.Size = New System.Drawing.Size(192, 22)
        Me.MenuPrinting.Text = "印刷(&P)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(189, 6)
        '
        'MenuEnd
        '
        Me.MenuEnd.Name = "MenuEnd"
        Me.MenuEnd.ShortcutKeyDisplayString = "Ctrl+X"
        Me.MenuEnd.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuEnd.Size = New System.Drawing.Size(192, 22)
        Me.MenuEnd.Text = "終了(&X)"
        '
        'RatioCheck
        '
        Me.RatioCheck.AutoSize = True
        Me.RatioCheck.Checked = True
        Me.RatioCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RatioCheck.Location = New System.Drawing.Point(46, 73)
        Me.RatioCheck.Name = "RatioCheck"
        Me.RatioCheck.Size = New System.Drawing.Size(15, 14)
        Me.RatioCheck.TabIndex = 16
        Me.RatioCheck.UseVisualStyleBackColor = True
        '
        'LandscapeCheck
        '
        Me.LandscapeCheck.AutoSize = True
        Me.LandscapeCheck.Checked = True
        Me.LandscapeCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LandscapeCheck.Location = New System.Drawing.Point(12, 73)
        Me.LandscapeCheck.Name = "LandscapeCheck"
        Me.LandscapeCheck.Size = New System.Drawing.Size(15, 14)
        Me.LandscapeCheck.TabIndex = 15
        Me.LandscapeCheck.UseVisualStyleBackColor = True
        '
        'RightMrg
        '
        Me.RightMrg.AutoSize = True
        Me.RightMrg.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RightMrg.Location = New System.Drawing.Point(50, 90)
        Me.RightMrg.Name = "RightMrg"
        Me.RightMrg.Size = New System.Drawing.Size(0, 11)
        Me.RightMrg.TabIndex = 14
        '
        'BtmMrg
        '
        Me.BtmMrg.AutoSize = True
        Me.BtmMrg.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtmMrg.Location = New System.Drawing.Point(35, 90)
        Me.BtmMrg.Name = "BtmMrg"
        Me.BtmMrg.Size = New System.Drawing.Size(0, 11)
        Me.BtmMrg.TabIndex = 13
        '
        'LeftMrg
        '
        Me.LeftMrg.AutoSize = True
        Me.LeftMrg.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LeftMrg.Location = New System.Drawing.Point(20, 90)
        Me.LeftMrg.Name = "LeftMrg"
        Me.LeftMrg.Size = New System.Drawing.Size(0, 11)
        Me.LeftMrg.TabIndex = 12
        '
        'TopMrg
        '
        Me.TopMrg.AutoSize = True
        Me.TopMrg.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TopMrg.Location = New System.Drawing.Point(5, 90)
        Me.TopMrg.Name = "TopMrg"
        Me.TopMrg.Size = New System.Drawing.Size(0, 11)
        Me.TopMrg.TabIndex = 2
        '
        'FrmWinP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(74, 58)
        Me.Controls.Add(Me.RatioCheck)
        Me.Controls.Add(Me.LandscapeCheck)
        Me.Controls.Add(Me.RightMrg)
        Me.Controls.Add(Me.BtmMrg)
        Me.Controls.Add(Me.LeftMrg)
        Me.Controls.Add(Me.TopMrg)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmWinP"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WinPrint"
        Me.TopMost = True
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
