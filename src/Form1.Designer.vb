<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.GameMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewGameMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.NetMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListenMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendStartMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdrLabel = New System.Windows.Forms.Label()
        Me.AdrBox = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GameMenu, Me.NetMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(620, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'GameMenu
        '
        Me.GameMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewGameMenu, Me.SaveMenu, Me.PlayMenu, Me.ExitMenu})
        Me.GameMenu.Name = "GameMenu"
        Me.GameMenu.Text = "対局(&G)"
        '
        'NewGameMenu
        '
        Me.NewGameMenu.Name = "NewGameMenu"
        Me.NewGameMenu.Text = "新規対局(&N)"
        '
        'SaveMenu
        '
        Me.SaveMenu.Name = "SaveMenu"
        Me.SaveMenu.Text = "棋譜を記録(&S)..."
        '
        'PlayMenu
        '
        Me.PlayMenu.Name = "PlayMenu"
        Me.PlayMenu.Text = "棋譜を再生(&P)..."
        '
        'ExitMenu
        '
        Me.ExitMenu.Name = "ExitMenu"
        Me.ExitMenu.Text = "終了(&X)"
        '
        'NetMenu
        '
        Me.NetMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListenMenu, Me.ConnectMenu, Me.SendStartMenu, Me.CloseMenu})
        Me.NetMenu.Name = "NetMenu"
        Me.NetMenu.Text = "通信(&C)"
        '
        'ListenMenu
        '
        Me.ListenMenu.Name = "ListenMenu"
        Me.ListenMenu.Text = "対局を待つ(&W)"
        '
        'ConnectMenu
        '
        Me.ConnectMenu.Name = "ConnectMenu"
        Me.ConnectMenu.Text = "接続(&C)"
        '
        'SendStartMenu
        '
        Me.SendStartMenu.Name = "SendStartMenu"
        Me.SendStartMenu.Text = "初期配置を送る(&I)"
        '
        'CloseMenu
        '
        Me.CloseMenu.Name = "CloseMenu"
        Me.CloseMenu.Text = "切断(&D)"
        '
        'AdrBox
        '
        Me.AdrBox.Location = New System.Drawing.Point(460, 560)
        Me.AdrBox.Name = "AdrBox"
        Me.AdrBox.Size = New System.Drawing.Size(150, 19)
        Me.AdrBox.TabIndex = 3
        '
        'AdrLabel
        '
        Me.AdrLabel.AutoSize = True
        Me.AdrLabel.Location = New System.Drawing.Point(370, 563)
        Me.AdrLabel.Name = "AdrLabel"
        Me.AdrLabel.TabIndex = 2
        Me.AdrLabel.Text = "相手のアドレス"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 588)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(620, 22)
        Me.StatusStrip1.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 17)
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "棋譜 (*.txt)|*.txt|すべて (*.*)|*.*"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "棋譜 (*.txt)|*.txt|すべて (*.*)|*.*"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 610)
        Me.Controls.Add(Me.AdrBox)
        Me.Controls.Add(Me.AdrLabel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "碁盤"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents GameMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewGameMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListenMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendStartMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdrLabel As System.Windows.Forms.Label
    Friend WithEvents AdrBox As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
