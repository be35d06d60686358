<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.付属ファイルのコピーToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.USBIOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.走行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.自動走行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.USBIO設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.USBIOデモToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.音声ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.音声認識ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.音声ファイル情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.音声ファイル認識ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.音声照合ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像認識ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像リスト作成ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cifar変換ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cifar回転ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnist変換ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ニューラルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.重み試験ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.連続学習ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像照合ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cifar試験ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 275)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(660, 160)
        Me.TextBox1.TabIndex = 0
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(12, 441)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(320, 19)
        Me.TextBox2.TabIndex = 1
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(352, 441)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(320, 19)
        Me.TextBox3.TabIndex = 2
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(12, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(320, 240)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(352, 27)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(320, 240)
        Me.PictureBox2.TabIndex = 4
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(690, 27)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox3.TabIndex = 5
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(690, 167)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox4.TabIndex = 6
        Me.PictureBox4.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.USBIOToolStripMenuItem, Me.音声ToolStripMenuItem, Me.画像ToolStripMenuItem, Me.ニューラルToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(804, 24)
        Me.MenuStrip1.TabIndex = 7
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.付属ファイルのコピーToolStripMenuItem, Me.終了ToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.Text = "ファイル"
        '
        '付属ファイルのコピーToolStripMenuItem
        '
        Me.付属ファイルのコピーToolStripMenuItem.Name = "付属ファイルのコピーToolStripMenuItem"
        Me.付属ファイルのコピーToolStripMenuItem.Text = "付属ファイルのコピー"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        'USBIOToolStripMenuItem
        '
        Me.USBIOToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.走行ToolStripMenuItem, Me.自動走行ToolStripMenuItem, Me.USBIO設定ToolStripMenuItem, Me.USBIOデモToolStripMenuItem})
        Me.USBIOToolStripMenuItem.Name = "USBIOToolStripMenuItem"
        Me.USBIOToolStripMenuItem.Text = "USB-IO"
        '
        '走行ToolStripMenuItem
        '
        Me.走行ToolStripMenuItem.Name = "走行ToolStripMenuItem"
        Me.走行ToolStripMenuItem.Text = "走行"
        '
        '自動走行ToolStripMenuItem
        '
        Me.自動走行ToolStripMenuItem.Name = "自動走行ToolStripMenuItem"
        Me.自動走行ToolStripMenuItem.Text = "自動走行"
        '
        'USBIO設定ToolStripMenuItem
        '
        Me.USBIO設定ToolStripMenuItem.Name = "USBIO設定ToolStripMenuItem"
        Me.USBIO設定ToolStripMenuItem.Text = "USB-IO設定"
        '
        'USBIOデモToolStripMenuItem
        '
        Me.USBIOデモToolStripMenuItem.Name = "USBIOデモToolStripMenuItem"
        Me.USBIOデモToolStripMenuItem.Text = "USB-IOデモ"
        '
        '音声ToolStripMenuItem
        '
        Me.音声ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.音声認識ToolStripMenuItem, Me.音声ファイル情報ToolStripMenuItem, Me.音声ファイル認識ToolStripMenuItem, Me.音声照合ToolStripMenuItem})
        Me.音声ToolStripMenuItem.Name = "音声ToolStripMenuItem"
        Me.音声ToolStripMenuItem.Text = "音声"
        '
        '音声認識ToolStripMenuItem
        '
        Me.音声認識ToolStripMenuItem.Name = "音声認識ToolStripMenuItem"
        Me.音声認識ToolStripMenuItem.Text = "音声認識"
        '
        '音声ファイル情報ToolStripMenuItem
        '
        Me.音声ファイル情報ToolStripMenuItem.Name = "音声ファイル情報ToolStripMenuItem"
        Me.音声ファイル情報ToolStripMenuItem.Text = "音声ファイル情報"
        '
        '音声ファイル認識ToolStripMenuItem
        '
        Me.音声ファイル認識ToolStripMenuItem.Name = "音声ファイル認識ToolStripMenuItem"
        Me.音声ファイル認識ToolStripMenuItem.Text = "音声ファイル認識"
        '
        '音声照合ToolStripMenuItem
        '
        Me.音声照合ToolStripMenuItem.Name = "音声照合ToolStripMenuItem"
        Me.音声照合ToolStripMenuItem.Text = "音声照合"
        '
        '画像ToolStripMenuItem
        '
        Me.画像ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.画像認識ToolStripMenuItem, Me.画像リスト作成ToolStripMenuItem, Me.cifar変換ToolStripMenuItem, Me.cifar回転ToolStripMenuItem, Me.mnist変換ToolStripMenuItem})
        Me.画像ToolStripMenuItem.Name = "画像ToolStripMenuItem"
        Me.画像ToolStripMenuItem.Text = "画像"
        '
        '画像認識ToolStripMenuItem
        '
        Me.画像認識ToolStripMenuItem.Name = "画像認識ToolStripMenuItem"
        Me.画像認識ToolStripMenuItem.Text = "画像認識"
        '
        '画像リスト作成ToolStripMenuItem
        '
        Me.画像リスト作成ToolStripMenuItem.Name = "画像リスト作成ToolStripMenuItem"
        Me.画像リスト作成ToolStripMenuItem.Text = "画像リスト作成"
        '
        'cifar変換ToolStripMenuItem
        '
        Me.cifar変換ToolStripMenuItem.Name = "cifar変換ToolStripMenuItem"
        Me.cifar変換ToolStripMenuItem.Text = "cifar変換"
        '
        'cifar回転ToolStripMenuItem
        '
        Me.cifar回転ToolStripMenuItem.Name = "cifar回転ToolStripMenuItem"
        Me.cifar回転ToolStripMenuItem.Text = "cifar回転"
        '
        'mnist変換ToolStripMenuItem
        '
        Me.mnist変換ToolStripMenuItem.Name = "mnist変換ToolStripMenuItem"
        Me.mnist変換ToolStripMenuItem.Text = "mnist変換"
        '
        'ニューラルToolStripMenuItem
        '
        Me.ニューラルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.重み試験ToolStripMenuItem, Me.連続学習ToolStripMenuItem, Me.画像照合ToolStripMenuItem, Me.cifar試験ToolStripMenuItem})
        Me.ニューラルToolStripMenuItem.Name = "ニューラルToolStripMenuItem"
        Me.ニューラルToolStripMenuItem.Text = "ニューラル"
        '
        '重み試験ToolStripMenuItem
        '
        Me.重み試験ToolStripMenuItem.Name = "重み試験ToolStripMenuItem"
        Me.重み試験ToolStripMenuItem.Text = "重み試験"
        '
        '連続学習ToolStripMenuItem
        '
        Me.連続学習ToolStripMenuItem.Name = "連続学習ToolStripMenuItem"
        Me.連続学習ToolStripMenuItem.Text = "連続学習"
        '
        '画像照合ToolStripMenuItem
        '
        Me.画像照合ToolStripMenuItem.Name = "画像照合ToolStripMenuItem"
        Me.画像照合ToolStripMenuItem.Text = "画像照合"
        '
        'cifar試験ToolStripMenuItem
        '
        Me.cifar試験ToolStripMenuItem.Name = "cifar試験ToolStripMenuItem"
        Me.cifar試験ToolStripMenuItem.Text = "cifar試験"
        '
        'Form4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(804, 472)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form4"
        Me.Text = "Form4"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 付属ファイルのコピーToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents USBIOToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 走行ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 自動走行ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents USBIO設定ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents USBIOデモToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 音声ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 音声認識ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 音声ファイル情報ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 音声ファイル認識ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 音声照合ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 画像ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 画像認識ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 画像リスト作成ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cifar変換ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cifar回転ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnist変換ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ニューラルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 重み試験ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 連続学習ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 画像照合ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cifar試験ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
End Class
