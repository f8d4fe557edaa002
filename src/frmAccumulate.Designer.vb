<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccumulate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccumulate))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnAccumulate = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblNHDPlusAttributes = New System.Windows.Forms.Label()
        Me.btnNHDPlusAttributesBrowse = New System.Windows.Forms.Button()
        Me.txtNHDPlusAttributes = New System.Windows.Forms.TextBox()
        Me.btnAccumulationFileDivergenceBrowse = New System.Windows.Forms.Button()
        Me.btnAccumulationFileTotalBrowse = New System.Windows.Forms.Button()
        Me.lblAccumulationFileDivergence = New System.Windows.Forms.Label()
        Me.txtAccumulationFileDivergence = New System.Windows.Forms.TextBox()
        Me.lblNHDPlusGlobalDataPath = New System.Windows.Forms.Label()
        Me.btnGlobalDataPathBrowse = New System.Windows.Forms.Button()
        Me.txtGlobalDataPath = New System.Windows.Forms.TextBox()
        Me.lblTempWorkpath = New System.Windows.Forms.Label()
        Me.btnTempWorkPathBrowse = New System.Windows.Forms.Button()
        Me.txtTempWorkPath = New System.Windows.Forms.TextBox()
        Me.txtAllocationFile = New System.Windows.Forms.TextBox()
        Me.lblAllocationFile = New System.Windows.Forms.Label()
        Me.lstbxRegionToAccumulate = New System.Windows.Forms.ListBox()
        Me.lblAccumulationOutputFileTotal = New System.Windows.Forms.Label()
        Me.btnAllocationFileBrowse = New System.Windows.Forms.Button()
        Me.txtAccumulationFileTotal = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.sfdlgAccumulationFile = New System.Windows.Forms.SaveFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblProcessing = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(695, 359)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 43)
        Me.btnExit.TabIndex = 12
        Me.btnExit.Text = "Close"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnAccumulate
        '
        Me.btnAccumulate.Location = New System.Drawing.Point(24, 359)
        Me.btnAccumulate.Name = "btnAccumulate"
        Me.btnAccumulate.Size = New System.Drawing.Size(72, 43)
        Me.btnAccumulate.TabIndex = 11
        Me.btnAccumulate.Text = "Run Accumulate"
        Me.btnAccumulate.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblNHDPlusAttributes)
        Me.Panel1.Controls.Add(Me.btnNHDPlusAttributesBrowse)
        Me.Panel1.Controls.Add(Me.txtNHDPlusAttributes)
        Me.Panel1.Controls.Add(Me.btnAccumulationFileDivergenceBrowse)
        Me.Panel1.Controls.Add(Me.btnAccumulationFileTotalBrowse)
        Me.Panel1.Controls.Add(Me.lblAccumulationFileDivergence)
        Me.Panel1.Controls.Add(Me.txtAccumulationFileDivergence)
        Me.Panel1.Controls.Add(Me.lblNHDPlusGlobalDataPath)
        Me.Panel1.Controls.Add(Me.btnGlobalDataPathBrowse)
        Me.Panel1.Controls.Add(Me.txtGlobalDataPath)
        Me.Panel1.Controls.Add(Me.lblTempWorkpath)
        Me.Panel1.Controls.Add(Me.btnTempWorkPathBrowse)
        Me.Panel1.Controls.Add(Me.txtTempWorkPath)
        Me.Panel1.Controls.Add(Me.txtAllocationFile)
        Me.Panel1.Controls.Add(Me.lblAllocationFile)
        Me.Panel1.Controls.Add(Me.lstbxRegionToAccumulate)
        Me.Panel1.Controls.Add(Me.lblAccumulationOutputFileTotal)
        Me.Panel1.Controls.Add(Me.btnAllocationFileBrowse)
        Me.Panel1.Controls.Add(Me.txtAccumulationFileTotal)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(821, 342)
        Me.Panel1.TabIndex = 28
        '
        'lblNHDPlusAttributes
        '
        Me.lblNHDPlusAttributes.AutoSize = True
        Me.lblNHDPlusAttributes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNHDPlusAttributes.Location = New System.Drawing.Point(11, 115)
        Me.lblNHDPlusAttributes.Name = "lblNHDPlusAttributes"
        Me.lblNHDPlusAttributes.Size = New System.Drawing.Size(373, 13)
        Me.lblNHDPlusAttributes.TabIndex = 82
        Me.lblNHDPlusAttributes.Text = "NHDPlus Attributes Path (Full path to \NHDPlusAttributes folder)"
        '
        'btnNHDPlusAttributesBrowse
        '
        Me.btnNHDPlusAttributesBrowse.Image = CType(resources.GetObject("btnNHDPlusAttributesBrowse.Image"), System.Drawing.Image)
        Me.btnNHDPlusAttributesBrowse.Location = New System.Drawing.Point(532, 108)
        Me.btnNHDPlusAttributesBrowse.Name = "btnNHDPlusAttributesBrowse"
        Me.btnNHDPlusAttributesBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnNHDPlusAttributesBrowse.TabIndex = 4
        Me.btnNHDPlusAttributesBrowse.Text = "Browse"
        Me.btnNHDPlusAttributesBrowse.UseVisualStyleBackColor = True
        '
        'txtNHDPlusAttributes
        '
        Me.txtNHDPlusAttributes.Location = New System.Drawing.Point(11, 131)
        Me.txtNHDPlusAttributes.Name = "txtNHDPlusAttributes"
        Me.txtNHDPlusAttributes.Size = New System.Drawing.Size(513, 20)
        Me.txtNHDPlusAttributes.TabIndex = 3
        '
        'btnAccumulationFileDivergenceBrowse
        '
        Me.btnAccumulationFileDivergenceBrowse.Image = CType(resources.GetObject("btnAccumulationFileDivergenceBrowse.Image"), System.Drawing.Image)
        Me.btnAccumulationFileDivergenceBrowse.Location = New System.Drawing.Point(532, 262)
        Me.btnAccumulationFileDivergenceBrowse.Name = "btnAccumulationFileDivergenceBrowse"
        Me.btnAccumulationFileDivergenceBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnAccumulationFileDivergenceBrowse.TabIndex = 10
        Me.btnAccumulationFileDivergenceBrowse.Text = "Browse"
        Me.btnAccumulationFileDivergenceBrowse.UseVisualStyleBackColor = True
        '
        'btnAccumulationFileTotalBrowse
        '
        Me.btnAccumulationFileTotalBrowse.Image = CType(resources.GetObject("btnAccumulationFileTotalBrowse.Image"), System.Drawing.Image)
        Me.btnAccumulationFileTotalBrowse.Location = New System.Drawing.Point(532, 211)
        Me.btnAccumulationFileTotalBrowse.Name = "btnAccumulationFileTotalBrowse"
        Me.btnAccumulationFileTotalBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnAccumulationFileTotalBrowse.TabIndex = 8
        Me.btnAccumulationFileTotalBrowse.Text = "Browse"
        Me.btnAccumulationFileTotalBrowse.UseVisualStyleBackColor = True
        '
        'lblAccumulationFileDivergence
        '
        Me.lblAccumulationFileDivergence.AutoSize = True
        Me.lblAccumulationFileDivergence.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccumulationFileDivergence.Location = New System.Drawing.Point(10, 261)
        Me.lblAccumulationFileDivergence.Name = "lblAccumulationFileDivergence"
        Me.lblAccumulationFileDivergence.Size = New System.Drawing.Size(303, 13)
        Me.lblAccumulationFileDivergence.TabIndex = 77
        Me.lblAccumulationFileDivergence.Text = "Accumulation Output Text File (Divergence Routing)"
        '
        'txtAccumulationFileDivergence
        '
        Me.txtAccumulationFileDivergence.Location = New System.Drawing.Point(11, 277)
        Me.txtAccumulationFileDivergence.Name = "txtAccumulationFileDivergence"
        Me.txtAccumulationFileDivergence.Size = New System.Drawing.Size(513, 20)
        Me.txtAccumulationFileDivergence.TabIndex = 9
        '
        'lblNHDPlusGlobalDataPath
        '
        Me.lblNHDPlusGlobalDataPath.AutoSize = True
        Me.lblNHDPlusGlobalDataPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNHDPlusGlobalDataPath.Location = New System.Drawing.Point(11, 62)
        Me.lblNHDPlusGlobalDataPath.Name = "lblNHDPlusGlobalDataPath"
        Me.lblNHDPlusGlobalDataPath.Size = New System.Drawing.Size(159, 13)
        Me.lblNHDPlusGlobalDataPath.TabIndex = 71
        Me.lblNHDPlusGlobalDataPath.Text = "NHDPlus Global Data Path"
        Me.lblNHDPlusGlobalDataPath.Visible = False
        '
        'btnGlobalDataPathBrowse
        '
        Me.btnGlobalDataPathBrowse.Image = CType(resources.GetObject("btnGlobalDataPathBrowse.Image"), System.Drawing.Image)
        Me.btnGlobalDataPathBrowse.Location = New System.Drawing.Point(531, 58)
        Me.btnGlobalDataPathBrowse.Name = "btnGlobalDataPathBrowse"
        Me.btnGlobalDataPathBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnGlobalDataPathBrowse.TabIndex = 70
        Me.btnGlobalDataPathBrowse.TabStop = False
        Me.btnGlobalDataPathBrowse.Text = "Browse"
        Me.btnGlobalDataPathBrowse.UseVisualStyleBackColor = True
        Me.btnGlobalDataPathBrowse.Visible = False
        '
        'txtGlobalDataPath
        '
        Me.txtGlobalDataPath.Location = New System.Drawing.Point(12, 78)
        Me.txtGlobalDataPath.Name = "txtGlobalDataPath"
        Me.txtGlobalDataPath.Size = New System.Drawing.Size(512, 20)
        Me.txtGlobalDataPath.TabIndex = 69
        Me.txtGlobalDataPath.TabStop = False
        Me.txtGlobalDataPath.Visible = False
        '
        'lblTempWorkpath
        '
        Me.lblTempWorkpath.AutoSize = True
        Me.lblTempWorkpath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempWorkpath.Location = New System.Drawing.Point(11, 11)
        Me.lblTempWorkpath.Name = "lblTempWorkpath"
        Me.lblTempWorkpath.Size = New System.Drawing.Size(130, 13)
        Me.lblTempWorkpath.TabIndex = 68
        Me.lblTempWorkpath.Text = "Temporary Work Path"
        '
        'btnTempWorkPathBrowse
        '
        Me.btnTempWorkPathBrowse.Image = CType(resources.GetObject("btnTempWorkPathBrowse.Image"), System.Drawing.Image)
        Me.btnTempWorkPathBrowse.Location = New System.Drawing.Point(530, 8)
        Me.btnTempWorkPathBrowse.Name = "btnTempWorkPathBrowse"
        Me.btnTempWorkPathBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnTempWorkPathBrowse.TabIndex = 2
        Me.btnTempWorkPathBrowse.Text = "Browse"
        Me.btnTempWorkPathBrowse.UseVisualStyleBackColor = True
        '
        'txtTempWorkPath
        '
        Me.txtTempWorkPath.Location = New System.Drawing.Point(12, 27)
        Me.txtTempWorkPath.Name = "txtTempWorkPath"
        Me.txtTempWorkPath.Size = New System.Drawing.Size(512, 20)
        Me.txtTempWorkPath.TabIndex = 1
        '
        'txtAllocationFile
        '
        Me.txtAllocationFile.Location = New System.Drawing.Point(11, 175)
        Me.txtAllocationFile.Name = "txtAllocationFile"
        Me.txtAllocationFile.Size = New System.Drawing.Size(513, 20)
        Me.txtAllocationFile.TabIndex = 5
        '
        'lblAllocationFile
        '
        Me.lblAllocationFile.AutoSize = True
        Me.lblAllocationFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllocationFile.Location = New System.Drawing.Point(11, 159)
        Me.lblAllocationFile.Name = "lblAllocationFile"
        Me.lblAllocationFile.Size = New System.Drawing.Size(153, 13)
        Me.lblAllocationFile.TabIndex = 54
        Me.lblAllocationFile.Text = "Allocation Input Text  File"
        '
        'lstbxRegionToAccumulate
        '
        Me.lstbxRegionToAccumulate.FormattingEnabled = True
        Me.lstbxRegionToAccumulate.Location = New System.Drawing.Point(609, 247)
        Me.lstbxRegionToAccumulate.Name = "lstbxRegionToAccumulate"
        Me.lstbxRegionToAccumulate.Size = New System.Drawing.Size(33, 30)
        Me.lstbxRegionToAccumulate.TabIndex = 49
        Me.lstbxRegionToAccumulate.Visible = False
        '
        'lblAccumulationOutputFileTotal
        '
        Me.lblAccumulationOutputFileTotal.AutoSize = True
        Me.lblAccumulationOutputFileTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccumulationOutputFileTotal.Location = New System.Drawing.Point(11, 210)
        Me.lblAccumulationOutputFileTotal.Name = "lblAccumulationOutputFileTotal"
        Me.lblAccumulationOutputFileTotal.Size = New System.Drawing.Size(324, 13)
        Me.lblAccumulationOutputFileTotal.TabIndex = 47
        Me.lblAccumulationOutputFileTotal.Text = "Accumulation Output Text File (Total Upstream Routing)"
        '
        'btnAllocationFileBrowse
        '
        Me.btnAllocationFileBrowse.Image = CType(resources.GetObject("btnAllocationFileBrowse.Image"), System.Drawing.Image)
        Me.btnAllocationFileBrowse.Location = New System.Drawing.Point(531, 159)
        Me.btnAllocationFileBrowse.Name = "btnAllocationFileBrowse"
        Me.btnAllocationFileBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnAllocationFileBrowse.TabIndex = 6
        Me.btnAllocationFileBrowse.Text = "Browse"
        Me.btnAllocationFileBrowse.UseVisualStyleBackColor = True
        '
        'txtAccumulationFileTotal
        '
        Me.txtAccumulationFileTotal.Location = New System.Drawing.Point(11, 226)
        Me.txtAccumulationFileTotal.Name = "txtAccumulationFileTotal"
        Me.txtAccumulationFileTotal.Size = New System.Drawing.Size(513, 20)
        Me.txtAccumulationFileTotal.TabIndex = 7
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'sfdlgAccumulationFile
        '
        Me.sfdlgAccumulationFile.OverwritePrompt = False
        '
        'lblProcessing
        '
        Me.lblProcessing.AutoSize = True
        Me.lblProcessing.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessing.ForeColor = System.Drawing.Color.Yellow
        Me.lblProcessing.Location = New System.Drawing.Point(198, 370)
        Me.lblProcessing.Name = "lblProcessing"
        Me.lblProcessing.Size = New System.Drawing.Size(335, 20)
        Me.lblProcessing.TabIndex = 29
        Me.lblProcessing.Text = "Processing Allocation File, Please Wait..."
        Me.lblProcessing.Visible = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmAccumulate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(829, 420)
        Me.Controls.Add(Me.lblProcessing)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnAccumulate)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmAccumulate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CA3TV2 - Accumulate"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnAccumulate As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtAccumulationFileTotal As System.Windows.Forms.TextBox
    Friend WithEvents btnAllocationFileBrowse As System.Windows.Forms.Button
    Friend WithEvents lblAccumulationOutputFileTotal As System.Windows.Forms.Label
    Friend WithEvents lstbxRegionToAccumulate As System.Windows.Forms.ListBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdlgAccumulationFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblProcessing As System.Windows.Forms.Label
    Friend WithEvents lblAllocationFile As System.Windows.Forms.Label
    Friend WithEvents txtAllocationFile As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblNHDPlusGlobalDataPath As System.Windows.Forms.Label
    Friend WithEvents btnGlobalDataPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtGlobalDataPath As System.Windows.Forms.TextBox
    Friend WithEvents lblTempWorkpath As System.Windows.Forms.Label
    Friend WithEvents btnTempWorkPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtTempWorkPath As System.Windows.Forms.TextBox
    Friend WithEvents lblAccumulationFileDivergence As System.Windows.Forms.Label
    Friend WithEvents txtAccumulationFileDivergence As System.Windows.Forms.TextBox
    Friend WithEvents btnAccumulationFileTotalBrowse As System.Windows.Forms.Button
    Friend WithEvents btnAccumulationFileDivergenceBrowse As System.Windows.Forms.Button
    Friend WithEvents lblNHDPlusAttributes As System.Windows.Forms.Label
    Friend WithEvents btnNHDPlusAttributesBrowse As System.Windows.Forms.Button
    Friend WithEvents txtNHDPlusAttributes As System.Windows.Forms.TextBox
End Class
