<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBldDrainageArea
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBldDrainageArea))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnBldDrainageArea = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblTempWorkpath = New System.Windows.Forms.Label()
        Me.btnTempWorkPathBldDABrowse = New System.Windows.Forms.Button()
        Me.txtTempWorkPathBldDA = New System.Windows.Forms.TextBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lstbxAllocationFile = New System.Windows.Forms.ListBox()
        Me.lblAppendedAllocateFile = New System.Windows.Forms.Label()
        Me.lblAllocationFile = New System.Windows.Forms.Label()
        Me.btnAllocationFileBrowse = New System.Windows.Forms.Button()
        Me.txtAllocationFile = New System.Windows.Forms.TextBox()
        Me.lblAllocationFileList = New System.Windows.Forms.Label()
        Me.btnAppendedAllocationFileBrowse = New System.Windows.Forms.Button()
        Me.txtAppendedAllocationFile = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.sfdlgAppendedAllocationFile = New System.Windows.Forms.SaveFileDialog()
        Me.lblProcessing = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(496, 466)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 49)
        Me.btnExit.TabIndex = 25
        Me.btnExit.Text = "Close"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnBldDrainageArea
        '
        Me.btnBldDrainageArea.Location = New System.Drawing.Point(24, 466)
        Me.btnBldDrainageArea.Name = "btnBldDrainageArea"
        Me.btnBldDrainageArea.Size = New System.Drawing.Size(72, 49)
        Me.btnBldDrainageArea.TabIndex = 27
        Me.btnBldDrainageArea.Text = "Run Append"
        Me.btnBldDrainageArea.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblTempWorkpath)
        Me.Panel1.Controls.Add(Me.btnTempWorkPathBldDABrowse)
        Me.Panel1.Controls.Add(Me.txtTempWorkPathBldDA)
        Me.Panel1.Controls.Add(Me.btnDelete)
        Me.Panel1.Controls.Add(Me.lstbxAllocationFile)
        Me.Panel1.Controls.Add(Me.lblAppendedAllocateFile)
        Me.Panel1.Controls.Add(Me.lblAllocationFile)
        Me.Panel1.Controls.Add(Me.btnAllocationFileBrowse)
        Me.Panel1.Controls.Add(Me.txtAllocationFile)
        Me.Panel1.Controls.Add(Me.lblAllocationFileList)
        Me.Panel1.Controls.Add(Me.btnAppendedAllocationFileBrowse)
        Me.Panel1.Controls.Add(Me.txtAppendedAllocationFile)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(599, 450)
        Me.Panel1.TabIndex = 28
        '
        'lblTempWorkpath
        '
        Me.lblTempWorkpath.AutoSize = True
        Me.lblTempWorkpath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempWorkpath.Location = New System.Drawing.Point(8, 298)
        Me.lblTempWorkpath.Name = "lblTempWorkpath"
        Me.lblTempWorkpath.Size = New System.Drawing.Size(130, 13)
        Me.lblTempWorkpath.TabIndex = 71
        Me.lblTempWorkpath.Text = "Temporary Work Path"
        '
        'btnTempWorkPathBldDABrowse
        '
        Me.btnTempWorkPathBldDABrowse.Image = CType(resources.GetObject("btnTempWorkPathBldDABrowse.Image"), System.Drawing.Image)
        Me.btnTempWorkPathBldDABrowse.Location = New System.Drawing.Point(511, 298)
        Me.btnTempWorkPathBldDABrowse.Name = "btnTempWorkPathBldDABrowse"
        Me.btnTempWorkPathBldDABrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnTempWorkPathBldDABrowse.TabIndex = 70
        Me.btnTempWorkPathBldDABrowse.Text = "Browse"
        Me.btnTempWorkPathBldDABrowse.UseVisualStyleBackColor = True
        '
        'txtTempWorkPathBldDA
        '
        Me.txtTempWorkPathBldDA.Location = New System.Drawing.Point(9, 314)
        Me.txtTempWorkPathBldDA.Name = "txtTempWorkPathBldDA"
        Me.txtTempWorkPathBldDA.Size = New System.Drawing.Size(494, 20)
        Me.txtTempWorkPathBldDA.TabIndex = 69
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(509, 100)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(41, 43)
        Me.btnDelete.TabIndex = 50
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lstbxAllocationFile
        '
        Me.lstbxAllocationFile.FormattingEnabled = True
        Me.lstbxAllocationFile.Location = New System.Drawing.Point(11, 101)
        Me.lstbxAllocationFile.Name = "lstbxAllocationFile"
        Me.lstbxAllocationFile.Size = New System.Drawing.Size(492, 173)
        Me.lstbxAllocationFile.TabIndex = 49
        '
        'lblAppendedAllocateFile
        '
        Me.lblAppendedAllocateFile.AutoSize = True
        Me.lblAppendedAllocateFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppendedAllocateFile.Location = New System.Drawing.Point(11, 384)
        Me.lblAppendedAllocateFile.Name = "lblAppendedAllocateFile"
        Me.lblAppendedAllocateFile.Size = New System.Drawing.Size(148, 13)
        Me.lblAppendedAllocateFile.TabIndex = 47
        Me.lblAppendedAllocateFile.Text = "Appended Allocation File"
        '
        'lblAllocationFile
        '
        Me.lblAllocationFile.AutoSize = True
        Me.lblAllocationFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllocationFile.Location = New System.Drawing.Point(11, 27)
        Me.lblAllocationFile.Name = "lblAllocationFile"
        Me.lblAllocationFile.Size = New System.Drawing.Size(87, 13)
        Me.lblAllocationFile.TabIndex = 46
        Me.lblAllocationFile.Text = "Allocation File"
        '
        'btnAllocationFileBrowse
        '
        Me.btnAllocationFileBrowse.Image = CType(resources.GetObject("btnAllocationFileBrowse.Image"), System.Drawing.Image)
        Me.btnAllocationFileBrowse.Location = New System.Drawing.Point(509, 15)
        Me.btnAllocationFileBrowse.Name = "btnAllocationFileBrowse"
        Me.btnAllocationFileBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnAllocationFileBrowse.TabIndex = 45
        Me.btnAllocationFileBrowse.Text = "Browse"
        Me.btnAllocationFileBrowse.UseVisualStyleBackColor = True
        '
        'txtAllocationFile
        '
        Me.txtAllocationFile.Location = New System.Drawing.Point(11, 43)
        Me.txtAllocationFile.Name = "txtAllocationFile"
        Me.txtAllocationFile.Size = New System.Drawing.Size(492, 20)
        Me.txtAllocationFile.TabIndex = 44
        '
        'lblAllocationFileList
        '
        Me.lblAllocationFileList.AutoSize = True
        Me.lblAllocationFileList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllocationFileList.Location = New System.Drawing.Point(11, 84)
        Me.lblAllocationFileList.Name = "lblAllocationFileList"
        Me.lblAllocationFileList.Size = New System.Drawing.Size(111, 13)
        Me.lblAllocationFileList.TabIndex = 39
        Me.lblAllocationFileList.Text = "Allocation File List"
        '
        'btnAppendedAllocationFileBrowse
        '
        Me.btnAppendedAllocationFileBrowse.Image = CType(resources.GetObject("btnAppendedAllocationFileBrowse.Image"), System.Drawing.Image)
        Me.btnAppendedAllocationFileBrowse.Location = New System.Drawing.Point(509, 373)
        Me.btnAppendedAllocationFileBrowse.Name = "btnAppendedAllocationFileBrowse"
        Me.btnAppendedAllocationFileBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnAppendedAllocationFileBrowse.TabIndex = 30
        Me.btnAppendedAllocationFileBrowse.Text = "Browse"
        Me.btnAppendedAllocationFileBrowse.UseVisualStyleBackColor = True
        '
        'txtAppendedAllocationFile
        '
        Me.txtAppendedAllocationFile.Location = New System.Drawing.Point(11, 401)
        Me.txtAppendedAllocationFile.Name = "txtAppendedAllocationFile"
        Me.txtAppendedAllocationFile.Size = New System.Drawing.Size(492, 20)
        Me.txtAppendedAllocationFile.TabIndex = 28
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'sfdlgAppendedAllocationFile
        '
        Me.sfdlgAppendedAllocationFile.OverwritePrompt = False
        '
        'lblProcessing
        '
        Me.lblProcessing.AutoSize = True
        Me.lblProcessing.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessing.ForeColor = System.Drawing.Color.Yellow
        Me.lblProcessing.Location = New System.Drawing.Point(117, 477)
        Me.lblProcessing.Name = "lblProcessing"
        Me.lblProcessing.Size = New System.Drawing.Size(342, 20)
        Me.lblProcessing.TabIndex = 29
        Me.lblProcessing.Text = "Appending Allocation Files, Please Wait..."
        Me.lblProcessing.Visible = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmBldDrainageArea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(600, 530)
        Me.Controls.Add(Me.lblProcessing)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnBldDrainageArea)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmBldDrainageArea"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CA3TV2"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnBldDrainageArea As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAppendedAllocationFileBrowse As System.Windows.Forms.Button
    Friend WithEvents txtAppendedAllocationFile As System.Windows.Forms.TextBox
    Friend WithEvents lblAllocationFileList As System.Windows.Forms.Label
    Friend WithEvents lblAllocationFile As System.Windows.Forms.Label
    Friend WithEvents btnAllocationFileBrowse As System.Windows.Forms.Button
    Friend WithEvents txtAllocationFile As System.Windows.Forms.TextBox
    Friend WithEvents lblAppendedAllocateFile As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdlgAppendedAllocationFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblProcessing As System.Windows.Forms.Label
    Friend WithEvents lstbxAllocationFile As System.Windows.Forms.ListBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblTempWorkpath As System.Windows.Forms.Label
    Friend WithEvents btnTempWorkPathBldDABrowse As System.Windows.Forms.Button
    Friend WithEvents txtTempWorkPathBldDA As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
