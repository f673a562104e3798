<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MenuStrip3 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.読み込みToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.解析ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.実行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.分割図ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.番号なしToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.番号ありToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.変形図ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.番号表示なしToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.節点要素番号表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.応力ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MisesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SigmaxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SigmayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TauxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.編集ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピーToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(114, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ファイル名"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(191, 43)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(350, 20)
        Me.TextBox1.TabIndex = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(848, 635)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'MenuStrip3
        '
        Me.MenuStrip3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.MenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.解析ToolStripMenuItem, Me.表示ToolStripMenuItem, Me.編集ToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip3.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip3.Name = "MenuStrip3"
        Me.MenuStrip3.Size = New System.Drawing.Size(848, 24)
        Me.MenuStrip3.TabIndex = 14
        Me.MenuStrip3.Text = "MenuStrip3"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.読み込みToolStripMenuItem, Me.終了ToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.Size = New System.Drawing.Size(79, 20)
        Me.ファイルToolStripMenuItem.Text = "ファイル(&F)"
        '
        '読み込みToolStripMenuItem
        '
        Me.読み込みToolStripMenuItem.Name = "読み込みToolStripMenuItem"
        Me.読み込みToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.読み込みToolStripMenuItem.Text = "読み込み(&R)"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.終了ToolStripMenuItem.Text = "終了(&E)"
        '
        '解析ToolStripMenuItem
        '
        Me.解析ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.実行ToolStripMenuItem})
        Me.解析ToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.解析ToolStripMenuItem.Name = "解析ToolStripMenuItem"
        Me.解析ToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.解析ToolStripMenuItem.Text = "解析(&A)"
        '
        '実行ToolStripMenuItem
        '
        Me.実行ToolStripMenuItem.Name = "実行ToolStripMenuItem"
        Me.実行ToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.実行ToolStripMenuItem.Text = "実行"
        '
        '表示ToolStripMenuItem
        '
        Me.表示ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.分割図ToolStripMenuItem, Me.変形図ToolStripMenuItem, Me.応力ToolStripMenuItem})
        Me.表示ToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.表示ToolStripMenuItem.Name = "表示ToolStripMenuItem"
        Me.表示ToolStripMenuItem.Size = New System.Drawing.Size(69, 20)
        Me.表示ToolStripMenuItem.Text = "表示(&D)"
        '
        '分割図ToolStripMenuItem
        '
        Me.分割図ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.番号なしToolStripMenuItem, Me.番号ありToolStripMenuItem})
        Me.分割図ToolStripMenuItem.Name = "分割図ToolStripMenuItem"
        Me.分割図ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.分割図ToolStripMenuItem.Text = "分割図"
        '
        '番号なしToolStripMenuItem
        '
        Me.番号なしToolStripMenuItem.Name = "番号なしToolStripMenuItem"
        Me.番号なしToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.番号なしToolStripMenuItem.Text = "番号なし"
        '
        '番号ありToolStripMenuItem
        '
        Me.番号ありToolStripMenuItem.Name = "番号ありToolStripMenuItem"
        Me.番号ありToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.番号ありToolStripMenuItem.Text = "番号あり"
        '
        '変形図ToolStripMenuItem
        '
        Me.変形図ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.番号表示なしToolStripMenuItem, Me.節点要素番号表示ToolStripMenuItem})
        Me.変形図ToolStripMenuItem.Name = "変形図ToolStripMenuItem"
        Me.変形図ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.変形図ToolStripMenuItem.Text = "変形図(&D)"
        '
        '番号表示なしToolStripMenuItem
        '
        Me.番号表示なしToolStripMenuItem.Name = "番号表示なしToolStripMenuItem"
        Me.番号表示なしToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.番号表示なしToolStripMenuItem.Text = "番号表示なし"
        '
        '節点要素番号表示ToolStripMenuItem
        '
        Me.節点要素番号表示ToolStripMenuItem.Name = "節点要素番号表示ToolStripMenuItem"
        Me.節点要素番号表示ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.節点要素番号表示ToolStripMenuItem.Text = "節点、要素番号表示"
        '
        '応力ToolStripMenuItem
        '
        Me.応力ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MisesToolStripMenuItem, Me.SigmaxToolStripMenuItem, Me.SigmayToolStripMenuItem, Me.TauxyToolStripMenuItem})
        Me.応力ToolStripMenuItem.Name = "応力ToolStripMenuItem"
        Me.応力ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.応力ToolStripMenuItem.Text = "応力(&S)"
        '
        'MisesToolStripMenuItem
        '
        Me.MisesToolStripMenuItem.Name = "MisesToolStripMenuItem"
        Me.MisesToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.MisesToolStripMenuItem.Text = "Mises"
        '
        'SigmaxToolStripMenuItem
        '
        Me.SigmaxToolStripMenuItem.Name = "SigmaxToolStripMenuItem"
        Me.SigmaxToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.SigmaxToolStripMenuItem.Text = "sigma-x"
        '
        'SigmayToolStripMenuItem
        '
        Me.SigmayToolStripMenuItem.Name = "SigmayToolStripMenuItem"
        Me.SigmayToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.SigmayToolStripMenuItem.Text = "sigma-y"
        '
        'TauxyToolStripMenuItem
        '
        Me.TauxyToolStripMenuItem.Name = "TauxyToolStripMenuItem"
        Me.TauxyToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.TauxyToolStripMenuItem.Text = "tau-xy"
        '
        '編集ToolStripMenuItem
        '
        Me.編集ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.コピーToolStripMenuItem})
        Me.編集ToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.編集ToolStripMenuItem.Name = "編集ToolStripMenuItem"
        Me.編集ToolStripMenuItem.Size = New System.Drawing.Size(67, 20)
        Me.編集ToolStripMenuItem.Text = "編集(&E)"
        '
        'コピーToolStripMenuItem
        '
        Me.コピーToolStripMenuItem.Name = "コピーToolStripMenuItem"
        Me.コピーToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.コピーToolStripMenuItem.Text = "コピー(&C)"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VersionToolStripMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(86, 20)
        Me.HelpToolStripMenuItem.Text = "Version(&V)"
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        Me.VersionToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.VersionToolStripMenuItem.Text = "Version表示"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 637)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(848, 22)
        Me.StatusStrip1.TabIndex = 15
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(848, 25)
        Me.ToolStrip1.TabIndex = 16
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "File"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "解析実行"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Copy"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(848, 659)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip3)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "三角形要素による平面弾性問題解析"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip3.ResumeLayout(False)
        Me.MenuStrip3.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents MenuStrip3 As MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 読み込みToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 解析ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 実行ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 表示ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 変形図ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 応力ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MisesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SigmaxToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SigmayToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TauxyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 編集ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 番号表示なしToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 節点要素番号表示ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents コピーToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 分割図ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 番号なしToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 番号ありToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
End Class
