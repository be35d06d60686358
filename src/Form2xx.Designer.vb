<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2xx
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.マルコフToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.xmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XmlToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Xml1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XmlToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Xml変換2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Process1 = New System.Diagnostics.Process()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 21)
        Me.TextBox1.MaximumSize = New System.Drawing.Size(268, 172)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(268, 172)
        Me.TextBox1.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.マルコフToolStripMenuItem, Me.xmlToolStripMenuItem, Me.終了ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(284, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'マルコフToolStripMenuItem
        '
        Me.マルコフToolStripMenuItem.Name = "マルコフToolStripMenuItem"
        Me.マルコフToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.マルコフToolStripMenuItem.Text = "マルコフ"
        '
        'xmlToolStripMenuItem
        '
        Me.xmlToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XmlToolStripMenuItem1, Me.Xml1ToolStripMenuItem, Me.XmlToolStripMenuItem2, Me.Xml変換2ToolStripMenuItem})
        Me.xmlToolStripMenuItem.Name = "xmlToolStripMenuItem"
        Me.xmlToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.xmlToolStripMenuItem.Text = "xml変換"
        '
        'XmlToolStripMenuItem1
        '
        Me.XmlToolStripMenuItem1.Name = "XmlToolStripMenuItem1"
        Me.XmlToolStripMenuItem1.Size = New System.Drawing.Size(99, 22)
        Me.XmlToolStripMenuItem1.Text = "xml1"
        '
        'Xml1ToolStripMenuItem
        '
        Me.Xml1ToolStripMenuItem.Name = "Xml1ToolStripMenuItem"
        Me.Xml1ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.Xml1ToolStripMenuItem.Text = "xml2"
        '
        'XmlToolStripMenuItem2
        '
        Me.XmlToolStripMenuItem2.Name = "XmlToolStripMenuItem2"
        Me.XmlToolStripMenuItem2.Size = New System.Drawing.Size(99, 22)
        Me.XmlToolStripMenuItem2.Text = " 　"
        '
        'Xml変換2ToolStripMenuItem
        '
        Me.Xml変換2ToolStripMenuItem.Name = "Xml変換2ToolStripMenuItem"
        Me.Xml変換2ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.Xml変換2ToolStripMenuItem.Text = "　"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        'Process1
        '
        Me.Process1.StartInfo.Domain = ""
        Me.Process1.StartInfo.LoadUserProfile = False
        Me.Process1.StartInfo.Password = Nothing
        Me.Process1.StartInfo.StandardErrorEncoding = Nothing
        Me.Process1.StartInfo.StandardOutputEncoding = Nothing
        Me.Process1.StartInfo.UserName = ""
        Me.Process1.SynchronizingObject = Me
        '
        'Form2xx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 192)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximumSize = New System.Drawing.Size(300, 231)
        Me.Name = "Form2xx"
        Me.Text = "Form2xx"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents マルコフToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents xmlToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents XmlToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Xml1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Process1 As Process
    Friend WithEvents XmlToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents Xml変換2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As ToolStripMenuItem
End Class
