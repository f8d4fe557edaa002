<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lblAbout = New System.Windows.Forms.Label()
        Me.lblAllocate = New System.Windows.Forms.Label()
        Me.lblDeleteLog = New System.Windows.Forms.Label()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.lblQuit = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblToolName = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.rtxtbxMain = New System.Windows.Forms.RichTextBox()
        Me.lblAppend = New System.Windows.Forms.Label()
        Me.lblAccumulate = New System.Windows.Forms.Label()
        Me.fbdNHDPlusPath = New System.Windows.Forms.FolderBrowserDialog()
        Me.fbdTempWorkAreaPath = New System.Windows.Forms.FolderBrowserDialog()
        Me.fbdApplicationDataPath = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAbout
        '
        Me.lblAbout.AutoSize = True
        Me.lblAbout.BackColor = System.Drawing.Color.Transparent
        Me.lblAbout.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbout.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblAbout.Image = CType(resources.GetObject("lblAbout.Image"), System.Drawing.Image)
        Me.lblAbout.Location = New System.Drawing.Point(115, 141)
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Size = New System.Drawing.Size(58, 22)
        Me.lblAbout.TabIndex = 1
        Me.lblAbout.Text = "About"
        '
        'lblAllocate
        '
        Me.lblAllocate.AutoSize = True
        Me.lblAllocate.BackColor = System.Drawing.SystemColors.Window
        Me.lblAllocate.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllocate.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblAllocate.Image = CType(resources.GetObject("lblAllocate.Image"), System.Drawing.Image)
        Me.lblAllocate.Location = New System.Drawing.Point(98, 201)
        Me.lblAllocate.Name = "lblAllocate"
        Me.lblAllocate.Size = New System.Drawing.Size(75, 22)
        Me.lblAllocate.TabIndex = 2
        Me.lblAllocate.Text = "Allocate"
        '
        'lblDeleteLog
        '
        Me.lblDeleteLog.AutoSize = True
        Me.lblDeleteLog.BackColor = System.Drawing.SystemColors.Window
        Me.lblDeleteLog.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeleteLog.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblDeleteLog.Image = CType(resources.GetObject("lblDeleteLog.Image"), System.Drawing.Image)
        Me.lblDeleteLog.Location = New System.Drawing.Point(79, 381)
        Me.lblDeleteLog.Name = "lblDeleteLog"
        Me.lblDeleteLog.Size = New System.Drawing.Size(94, 22)
        Me.lblDeleteLog.TabIndex = 3
        Me.lblDeleteLog.Text = "Delete Log"
        '
        'lblHelp
        '
        Me.lblHelp.AutoSize = True
        Me.lblHelp.BackColor = System.Drawing.SystemColors.Window
        Me.lblHelp.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHelp.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblHelp.Image = CType(resources.GetObject("lblHelp.Image"), System.Drawing.Image)
        Me.lblHelp.Location = New System.Drawing.Point(124, 441)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(49, 22)
        Me.lblHelp.TabIndex = 4
        Me.lblHelp.Text = "Help"
        '
        'lblQuit
        '
        Me.lblQuit.AutoSize = True
        Me.lblQuit.BackColor = System.Drawing.SystemColors.Window
        Me.lblQuit.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuit.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblQuit.Image = CType(resources.GetObject("lblQuit.Image"), System.Drawing.Image)
        Me.lblQuit.Location = New System.Drawing.Point(127, 501)
        Me.lblQuit.Name = "lblQuit"
        Me.lblQuit.Size = New System.Drawing.Size(46, 22)
        Me.lblQuit.TabIndex = 5
        Me.lblQuit.Text = "Quit"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(643, 80)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(633, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(206, 80)
        Me.PictureBox2.TabIndex = 9
        Me.PictureBox2.TabStop = False
        '
        'lblToolName
        '
        Me.lblToolName.AutoSize = True
        Me.lblToolName.Font = New System.Drawing.Font("Times New Roman", 24.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolName.Image = CType(resources.GetObject("lblToolName.Image"), System.Drawing.Image)
        Me.lblToolName.Location = New System.Drawing.Point(629, 22)
        Me.lblToolName.Name = "lblToolName"
        Me.lblToolName.Size = New System.Drawing.Size(153, 36)
        Me.lblToolName.TabIndex = 10
        Me.lblToolName.Text = "   CA3TV2"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(0, 106)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(179, 542)
        Me.PictureBox3.TabIndex = 11
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.DarkRed
        Me.PictureBox4.Location = New System.Drawing.Point(0, 79)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(839, 28)
        Me.PictureBox4.TabIndex = 12
        Me.PictureBox4.TabStop = False
        '
        'rtxtbxMain
        '
        Me.rtxtbxMain.BackColor = System.Drawing.SystemColors.Control
        Me.rtxtbxMain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtxtbxMain.CausesValidation = False
        Me.rtxtbxMain.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.rtxtbxMain.Location = New System.Drawing.Point(185, 106)
        Me.rtxtbxMain.Name = "rtxtbxMain"
        Me.rtxtbxMain.ReadOnly = True
        Me.rtxtbxMain.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtxtbxMain.Size = New System.Drawing.Size(607, 542)
        Me.rtxtbxMain.TabIndex = 13
        Me.rtxtbxMain.Text = "rtxtbxMain"
        '
        'lblAppend
        '
        Me.lblAppend.AutoSize = True
        Me.lblAppend.BackColor = System.Drawing.SystemColors.Window
        Me.lblAppend.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppend.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblAppend.Image = CType(resources.GetObject("lblAppend.Image"), System.Drawing.Image)
        Me.lblAppend.Location = New System.Drawing.Point(6, 261)
        Me.lblAppend.Name = "lblAppend"
        Me.lblAppend.Size = New System.Drawing.Size(166, 22)
        Me.lblAppend.TabIndex = 14
        Me.lblAppend.Text = "Append Allocations"
        '
        'lblAccumulate
        '
        Me.lblAccumulate.AutoSize = True
        Me.lblAccumulate.BackColor = System.Drawing.SystemColors.Window
        Me.lblAccumulate.Font = New System.Drawing.Font("Times New Roman", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccumulate.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblAccumulate.Image = CType(resources.GetObject("lblAccumulate.Image"), System.Drawing.Image)
        Me.lblAccumulate.Location = New System.Drawing.Point(67, 321)
        Me.lblAccumulate.Name = "lblAccumulate"
        Me.lblAccumulate.Size = New System.Drawing.Size(106, 22)
        Me.lblAccumulate.TabIndex = 15
        Me.lblAccumulate.Text = "Accumulate"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 649)
        Me.Controls.Add(Me.lblAccumulate)
        Me.Controls.Add(Me.lblAppend)
        Me.Controls.Add(Me.rtxtbxMain)
        Me.Controls.Add(Me.lblAllocate)
        Me.Controls.Add(Me.lblAbout)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.lblToolName)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblQuit)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.lblDeleteLog)
        Me.Controls.Add(Me.PictureBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "< tool name >"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAbout As System.Windows.Forms.Label
    Friend WithEvents lblAllocate As System.Windows.Forms.Label
    Friend WithEvents lblDeleteLog As System.Windows.Forms.Label
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents lblQuit As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblToolName As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents rtxtbxMain As System.Windows.Forms.RichTextBox
    Friend WithEvents lblAppend As System.Windows.Forms.Label
    Friend WithEvents lblAccumulate As System.Windows.Forms.Label
    Friend WithEvents fbdNHDPlusPath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents fbdTempWorkAreaPath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents fbdApplicationDataPath As System.Windows.Forms.FolderBrowserDialog
End Class
