<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAllocate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAllocate))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnAllocate = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnClearAttributeSetup = New System.Windows.Forms.Button()
        Me.lblVPUId = New System.Windows.Forms.Label()
        Me.cbVPUId = New System.Windows.Forms.ComboBox()
        Me.lblNHDPlusAttributes = New System.Windows.Forms.Label()
        Me.btnNHDPlusAttributesBrowse = New System.Windows.Forms.Button()
        Me.txtNHDPlusAttributes = New System.Windows.Forms.TextBox()
        Me.lblNHDPlusGlobalDataPath = New System.Windows.Forms.Label()
        Me.btnGlobalDataPathBrowse = New System.Windows.Forms.Button()
        Me.txtGlobalDataPath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnNHDPlusCatchmentBrowse = New System.Windows.Forms.Button()
        Me.txtNHDPlusCatchments = New System.Windows.Forms.TextBox()
        Me.lblTempWorkpath = New System.Windows.Forms.Label()
        Me.btnTempWorkPathBrowse = New System.Windows.Forms.Button()
        Me.txtTempWorkPath = New System.Windows.Forms.TextBox()
        Me.dgvContinuousAtt = New System.Windows.Forms.DataGridView()
        Me.nFieldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nAvg = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.nMax = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.nMin = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.nSum = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.grpbxGridType = New System.Windows.Forms.GroupBox()
        Me.rbGridTypeC = New System.Windows.Forms.RadioButton()
        Me.rbGridTypeN = New System.Windows.Forms.RadioButton()
        Me.lblAllocateOutputFile = New System.Windows.Forms.Label()
        Me.lblAttributeData = New System.Windows.Forms.Label()
        Me.btnAttributeDataBrowse = New System.Windows.Forms.Button()
        Me.txtAttributeData = New System.Windows.Forms.TextBox()
        Me.lblDataGridView = New System.Windows.Forms.Label()
        Me.btnAllocationFileBrowse = New System.Windows.Forms.Button()
        Me.txtAllocationFile = New System.Windows.Forms.TextBox()
        Me.dgvCategoricalAtt = New System.Windows.Forms.DataGridView()
        Me.cValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cFieldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cArea = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cPercent = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblAttributeFieldListMessage = New System.Windows.Forms.Label()
        Me.cbAttributeValueToAllocate = New System.Windows.Forms.ComboBox()
        Me.lblAttributeValueToAllocate = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAttributeDataFile = New System.Windows.Forms.TextBox()
        Me.btnAttributeDataFileBrowse = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.sfdlgAllocationFile = New System.Windows.Forms.SaveFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblProcessing = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.dgvContinuousAtt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpbxGridType.SuspendLayout()
        CType(Me.dgvCategoricalAtt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(550, 709)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 43)
        Me.btnExit.TabIndex = 17
        Me.btnExit.Text = "Close"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnAllocate
        '
        Me.btnAllocate.Location = New System.Drawing.Point(37, 709)
        Me.btnAllocate.Name = "btnAllocate"
        Me.btnAllocate.Size = New System.Drawing.Size(72, 43)
        Me.btnAllocate.TabIndex = 16
        Me.btnAllocate.Text = "Run Allocate"
        Me.btnAllocate.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnClearAttributeSetup)
        Me.Panel1.Controls.Add(Me.lblVPUId)
        Me.Panel1.Controls.Add(Me.cbVPUId)
        Me.Panel1.Controls.Add(Me.lblNHDPlusAttributes)
        Me.Panel1.Controls.Add(Me.btnNHDPlusAttributesBrowse)
        Me.Panel1.Controls.Add(Me.txtNHDPlusAttributes)
        Me.Panel1.Controls.Add(Me.lblNHDPlusGlobalDataPath)
        Me.Panel1.Controls.Add(Me.btnGlobalDataPathBrowse)
        Me.Panel1.Controls.Add(Me.txtGlobalDataPath)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.btnNHDPlusCatchmentBrowse)
        Me.Panel1.Controls.Add(Me.txtNHDPlusCatchments)
        Me.Panel1.Controls.Add(Me.lblTempWorkpath)
        Me.Panel1.Controls.Add(Me.btnTempWorkPathBrowse)
        Me.Panel1.Controls.Add(Me.txtTempWorkPath)
        Me.Panel1.Controls.Add(Me.dgvContinuousAtt)
        Me.Panel1.Controls.Add(Me.grpbxGridType)
        Me.Panel1.Controls.Add(Me.lblAllocateOutputFile)
        Me.Panel1.Controls.Add(Me.lblAttributeData)
        Me.Panel1.Controls.Add(Me.btnAttributeDataBrowse)
        Me.Panel1.Controls.Add(Me.txtAttributeData)
        Me.Panel1.Controls.Add(Me.lblDataGridView)
        Me.Panel1.Controls.Add(Me.btnAllocationFileBrowse)
        Me.Panel1.Controls.Add(Me.txtAllocationFile)
        Me.Panel1.Controls.Add(Me.dgvCategoricalAtt)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(18, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 689)
        Me.Panel1.TabIndex = 28
        '
        'btnClearAttributeSetup
        '
        Me.btnClearAttributeSetup.Location = New System.Drawing.Point(517, 467)
        Me.btnClearAttributeSetup.Name = "btnClearAttributeSetup"
        Me.btnClearAttributeSetup.Size = New System.Drawing.Size(89, 64)
        Me.btnClearAttributeSetup.TabIndex = 66
        Me.btnClearAttributeSetup.Text = "Clear Attribute Setup"
        Me.btnClearAttributeSetup.UseVisualStyleBackColor = True
        '
        'lblVPUId
        '
        Me.lblVPUId.AutoSize = True
        Me.lblVPUId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVPUId.Location = New System.Drawing.Point(12, 54)
        Me.lblVPUId.Name = "lblVPUId"
        Me.lblVPUId.Size = New System.Drawing.Size(43, 13)
        Me.lblVPUId.TabIndex = 68
        Me.lblVPUId.Text = "VPUId"
        '
        'cbVPUId
        '
        Me.cbVPUId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbVPUId.FormattingEnabled = True
        Me.cbVPUId.Location = New System.Drawing.Point(60, 51)
        Me.cbVPUId.Name = "cbVPUId"
        Me.cbVPUId.Size = New System.Drawing.Size(158, 21)
        Me.cbVPUId.TabIndex = 3
        '
        'lblNHDPlusAttributes
        '
        Me.lblNHDPlusAttributes.AutoSize = True
        Me.lblNHDPlusAttributes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNHDPlusAttributes.Location = New System.Drawing.Point(9, 128)
        Me.lblNHDPlusAttributes.Name = "lblNHDPlusAttributes"
        Me.lblNHDPlusAttributes.Size = New System.Drawing.Size(373, 13)
        Me.lblNHDPlusAttributes.TabIndex = 65
        Me.lblNHDPlusAttributes.Text = "NHDPlus Attributes Path (Full path to \NHDPlusAttributes folder)"
        '
        'btnNHDPlusAttributesBrowse
        '
        Me.btnNHDPlusAttributesBrowse.Image = CType(resources.GetObject("btnNHDPlusAttributesBrowse.Image"), System.Drawing.Image)
        Me.btnNHDPlusAttributesBrowse.Location = New System.Drawing.Point(524, 120)
        Me.btnNHDPlusAttributesBrowse.Name = "btnNHDPlusAttributesBrowse"
        Me.btnNHDPlusAttributesBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnNHDPlusAttributesBrowse.TabIndex = 7
        Me.btnNHDPlusAttributesBrowse.Text = "Browse"
        Me.btnNHDPlusAttributesBrowse.UseVisualStyleBackColor = True
        '
        'txtNHDPlusAttributes
        '
        Me.txtNHDPlusAttributes.Location = New System.Drawing.Point(9, 144)
        Me.txtNHDPlusAttributes.Name = "txtNHDPlusAttributes"
        Me.txtNHDPlusAttributes.Size = New System.Drawing.Size(492, 20)
        Me.txtNHDPlusAttributes.TabIndex = 6
        '
        'lblNHDPlusGlobalDataPath
        '
        Me.lblNHDPlusGlobalDataPath.AutoSize = True
        Me.lblNHDPlusGlobalDataPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNHDPlusGlobalDataPath.Location = New System.Drawing.Point(60, 77)
        Me.lblNHDPlusGlobalDataPath.Name = "lblNHDPlusGlobalDataPath"
        Me.lblNHDPlusGlobalDataPath.Size = New System.Drawing.Size(163, 13)
        Me.lblNHDPlusGlobalDataPath.TabIndex = 62
        Me.lblNHDPlusGlobalDataPath.Text = "NHDPlus Global Data Path "
        '
        'btnGlobalDataPathBrowse
        '
        Me.btnGlobalDataPathBrowse.Image = CType(resources.GetObject("btnGlobalDataPathBrowse.Image"), System.Drawing.Image)
        Me.btnGlobalDataPathBrowse.Location = New System.Drawing.Point(524, 66)
        Me.btnGlobalDataPathBrowse.Name = "btnGlobalDataPathBrowse"
        Me.btnGlobalDataPathBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnGlobalDataPathBrowse.TabIndex = 5
        Me.btnGlobalDataPathBrowse.Text = "Browse"
        Me.btnGlobalDataPathBrowse.UseVisualStyleBackColor = True
        '
        'txtGlobalDataPath
        '
        Me.txtGlobalDataPath.Location = New System.Drawing.Point(60, 93)
        Me.txtGlobalDataPath.Name = "txtGlobalDataPath"
        Me.txtGlobalDataPath.Size = New System.Drawing.Size(443, 20)
        Me.txtGlobalDataPath.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 179)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(385, 13)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "NHDPlus Catchment Path (Full path to \NHDPlusCatchment folder)"
        '
        'btnNHDPlusCatchmentBrowse
        '
        Me.btnNHDPlusCatchmentBrowse.Image = CType(resources.GetObject("btnNHDPlusCatchmentBrowse.Image"), System.Drawing.Image)
        Me.btnNHDPlusCatchmentBrowse.Location = New System.Drawing.Point(524, 174)
        Me.btnNHDPlusCatchmentBrowse.Name = "btnNHDPlusCatchmentBrowse"
        Me.btnNHDPlusCatchmentBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnNHDPlusCatchmentBrowse.TabIndex = 9
        Me.btnNHDPlusCatchmentBrowse.Text = "Browse"
        Me.btnNHDPlusCatchmentBrowse.UseVisualStyleBackColor = True
        '
        'txtNHDPlusCatchments
        '
        Me.txtNHDPlusCatchments.Location = New System.Drawing.Point(9, 195)
        Me.txtNHDPlusCatchments.Name = "txtNHDPlusCatchments"
        Me.txtNHDPlusCatchments.Size = New System.Drawing.Size(492, 20)
        Me.txtNHDPlusCatchments.TabIndex = 8
        '
        'lblTempWorkpath
        '
        Me.lblTempWorkpath.AutoSize = True
        Me.lblTempWorkpath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempWorkpath.Location = New System.Drawing.Point(11, 8)
        Me.lblTempWorkpath.Name = "lblTempWorkpath"
        Me.lblTempWorkpath.Size = New System.Drawing.Size(130, 13)
        Me.lblTempWorkpath.TabIndex = 56
        Me.lblTempWorkpath.Text = "Temporary Work Path"
        '
        'btnTempWorkPathBrowse
        '
        Me.btnTempWorkPathBrowse.Image = CType(resources.GetObject("btnTempWorkPathBrowse.Image"), System.Drawing.Image)
        Me.btnTempWorkPathBrowse.Location = New System.Drawing.Point(524, 4)
        Me.btnTempWorkPathBrowse.Name = "btnTempWorkPathBrowse"
        Me.btnTempWorkPathBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnTempWorkPathBrowse.TabIndex = 2
        Me.btnTempWorkPathBrowse.Text = "Browse"
        Me.btnTempWorkPathBrowse.UseVisualStyleBackColor = True
        '
        'txtTempWorkPath
        '
        Me.txtTempWorkPath.Location = New System.Drawing.Point(11, 24)
        Me.txtTempWorkPath.Name = "txtTempWorkPath"
        Me.txtTempWorkPath.Size = New System.Drawing.Size(492, 20)
        Me.txtTempWorkPath.TabIndex = 1
        '
        'dgvContinuousAtt
        '
        Me.dgvContinuousAtt.AllowUserToAddRows = False
        Me.dgvContinuousAtt.AllowUserToDeleteRows = False
        Me.dgvContinuousAtt.AllowUserToResizeRows = False
        Me.dgvContinuousAtt.ColumnHeadersHeight = 30
        Me.dgvContinuousAtt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.nFieldName, Me.nAvg, Me.nMax, Me.nMin, Me.nSum})
        Me.dgvContinuousAtt.Location = New System.Drawing.Point(11, 469)
        Me.dgvContinuousAtt.Name = "dgvContinuousAtt"
        Me.dgvContinuousAtt.RowTemplate.Height = 24
        Me.dgvContinuousAtt.Size = New System.Drawing.Size(396, 74)
        Me.dgvContinuousAtt.TabIndex = 52
        Me.dgvContinuousAtt.Visible = False
        '
        'nFieldName
        '
        Me.nFieldName.HeaderText = "Output Field Name"
        Me.nFieldName.MaxInputLength = 8
        Me.nFieldName.Name = "nFieldName"
        Me.nFieldName.ToolTipText = "Enter output field name for continuous attribute."
        Me.nFieldName.Width = 150
        '
        'nAvg
        '
        Me.nAvg.HeaderText = "Avg"
        Me.nAvg.Name = "nAvg"
        Me.nAvg.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.nAvg.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.nAvg.ToolTipText = "Select to get average attribute values in output."
        Me.nAvg.Width = 50
        '
        'nMax
        '
        Me.nMax.HeaderText = "Max"
        Me.nMax.Name = "nMax"
        Me.nMax.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.nMax.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.nMax.ToolTipText = "Select to get maximum attribute values in output."
        Me.nMax.Width = 50
        '
        'nMin
        '
        Me.nMin.HeaderText = "Min"
        Me.nMin.Name = "nMin"
        Me.nMin.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.nMin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.nMin.ToolTipText = "Select to get minimum attribute values in output."
        Me.nMin.Width = 50
        '
        'nSum
        '
        Me.nSum.HeaderText = "Sum"
        Me.nSum.Name = "nSum"
        Me.nSum.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.nSum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.nSum.ToolTipText = "Select to get sum of attribute values in output."
        Me.nSum.Width = 50
        '
        'grpbxGridType
        '
        Me.grpbxGridType.Controls.Add(Me.rbGridTypeC)
        Me.grpbxGridType.Controls.Add(Me.rbGridTypeN)
        Me.grpbxGridType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpbxGridType.Location = New System.Drawing.Point(11, 387)
        Me.grpbxGridType.Name = "grpbxGridType"
        Me.grpbxGridType.Size = New System.Drawing.Size(334, 46)
        Me.grpbxGridType.TabIndex = 51
        Me.grpbxGridType.TabStop = False
        Me.grpbxGridType.Text = "Raster Attribute Type"
        '
        'rbGridTypeC
        '
        Me.rbGridTypeC.AutoSize = True
        Me.rbGridTypeC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGridTypeC.Location = New System.Drawing.Point(219, 19)
        Me.rbGridTypeC.Name = "rbGridTypeC"
        Me.rbGridTypeC.Size = New System.Drawing.Size(109, 17)
        Me.rbGridTypeC.TabIndex = 15
        Me.rbGridTypeC.TabStop = True
        Me.rbGridTypeC.Text = "C - Categorical"
        Me.rbGridTypeC.UseVisualStyleBackColor = True
        '
        'rbGridTypeN
        '
        Me.rbGridTypeN.AutoSize = True
        Me.rbGridTypeN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGridTypeN.Location = New System.Drawing.Point(7, 19)
        Me.rbGridTypeN.Name = "rbGridTypeN"
        Me.rbGridTypeN.Size = New System.Drawing.Size(169, 17)
        Me.rbGridTypeN.TabIndex = 14
        Me.rbGridTypeN.TabStop = True
        Me.rbGridTypeN.Text = "N - Continuous Numerical"
        Me.rbGridTypeN.UseVisualStyleBackColor = True
        '
        'lblAllocateOutputFile
        '
        Me.lblAllocateOutputFile.AutoSize = True
        Me.lblAllocateOutputFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllocateOutputFile.Location = New System.Drawing.Point(11, 630)
        Me.lblAllocateOutputFile.Name = "lblAllocateOutputFile"
        Me.lblAllocateOutputFile.Size = New System.Drawing.Size(299, 13)
        Me.lblAllocateOutputFile.TabIndex = 47
        Me.lblAllocateOutputFile.Text = "Allocation Output Text File (Full path and file name)"
        '
        'lblAttributeData
        '
        Me.lblAttributeData.AutoSize = True
        Me.lblAttributeData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAttributeData.Location = New System.Drawing.Point(18, 241)
        Me.lblAttributeData.Name = "lblAttributeData"
        Me.lblAttributeData.Size = New System.Drawing.Size(71, 13)
        Me.lblAttributeData.TabIndex = 46
        Me.lblAttributeData.Text = "ESRI GRID"
        '
        'btnAttributeDataBrowse
        '
        Me.btnAttributeDataBrowse.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnAttributeDataBrowse.Image = CType(resources.GetObject("btnAttributeDataBrowse.Image"), System.Drawing.Image)
        Me.btnAttributeDataBrowse.Location = New System.Drawing.Point(526, 244)
        Me.btnAttributeDataBrowse.Name = "btnAttributeDataBrowse"
        Me.btnAttributeDataBrowse.Size = New System.Drawing.Size(56, 38)
        Me.btnAttributeDataBrowse.TabIndex = 11
        Me.btnAttributeDataBrowse.Text = "Browse"
        Me.btnAttributeDataBrowse.UseVisualStyleBackColor = True
        '
        'txtAttributeData
        '
        Me.txtAttributeData.Location = New System.Drawing.Point(18, 257)
        Me.txtAttributeData.Name = "txtAttributeData"
        Me.txtAttributeData.Size = New System.Drawing.Size(492, 20)
        Me.txtAttributeData.TabIndex = 10
        '
        'lblDataGridView
        '
        Me.lblDataGridView.AutoSize = True
        Me.lblDataGridView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataGridView.Location = New System.Drawing.Point(11, 448)
        Me.lblDataGridView.Name = "lblDataGridView"
        Me.lblDataGridView.Size = New System.Drawing.Size(137, 13)
        Me.lblDataGridView.TabIndex = 39
        Me.lblDataGridView.Text = " Raster Attribute Setup"
        '
        'btnAllocationFileBrowse
        '
        Me.btnAllocationFileBrowse.Image = CType(resources.GetObject("btnAllocationFileBrowse.Image"), System.Drawing.Image)
        Me.btnAllocationFileBrowse.Location = New System.Drawing.Point(529, 617)
        Me.btnAllocationFileBrowse.Name = "btnAllocationFileBrowse"
        Me.btnAllocationFileBrowse.Size = New System.Drawing.Size(56, 50)
        Me.btnAllocationFileBrowse.TabIndex = 15
        Me.btnAllocationFileBrowse.Text = "Browse"
        Me.btnAllocationFileBrowse.UseVisualStyleBackColor = True
        '
        'txtAllocationFile
        '
        Me.txtAllocationFile.Location = New System.Drawing.Point(11, 647)
        Me.txtAllocationFile.Name = "txtAllocationFile"
        Me.txtAllocationFile.Size = New System.Drawing.Size(492, 20)
        Me.txtAllocationFile.TabIndex = 14
        '
        'dgvCategoricalAtt
        '
        Me.dgvCategoricalAtt.ColumnHeadersHeight = 30
        Me.dgvCategoricalAtt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cValue, Me.cFieldName, Me.cArea, Me.cPercent})
        Me.dgvCategoricalAtt.Location = New System.Drawing.Point(11, 468)
        Me.dgvCategoricalAtt.Name = "dgvCategoricalAtt"
        Me.dgvCategoricalAtt.RowTemplate.Height = 24
        Me.dgvCategoricalAtt.Size = New System.Drawing.Size(465, 146)
        Me.dgvCategoricalAtt.TabIndex = 53
        Me.dgvCategoricalAtt.Visible = False
        '
        'cValue
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.cValue.DefaultCellStyle = DataGridViewCellStyle4
        Me.cValue.HeaderText = "Value"
        Me.cValue.Name = "cValue"
        Me.cValue.ToolTipText = "Enter a category value."
        '
        'cFieldName
        '
        Me.cFieldName.HeaderText = "Output Field Name"
        Me.cFieldName.MaxInputLength = 8
        Me.cFieldName.Name = "cFieldName"
        Me.cFieldName.ToolTipText = "Enter output field name for category."
        Me.cFieldName.Width = 150
        '
        'cArea
        '
        Me.cArea.HeaderText = "Area"
        Me.cArea.Name = "cArea"
        Me.cArea.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cArea.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.cArea.ToolTipText = "Select to get total attribute area in output."
        Me.cArea.Width = 40
        '
        'cPercent
        '
        Me.cPercent.HeaderText = "Area-Weighted %"
        Me.cPercent.Name = "cPercent"
        Me.cPercent.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cPercent.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.cPercent.ToolTipText = "Select to get area weighted percentages in output."
        Me.cPercent.Width = 130
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblAttributeFieldListMessage)
        Me.GroupBox1.Controls.Add(Me.cbAttributeValueToAllocate)
        Me.GroupBox1.Controls.Add(Me.lblAttributeValueToAllocate)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtAttributeDataFile)
        Me.GroupBox1.Controls.Add(Me.btnAttributeDataFileBrowse)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 221)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(594, 160)
        Me.GroupBox1.TabIndex = 52
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Raster Attribute Data (Esri Grid or other raster format.  Provide One Only)"
        '
        'lblAttributeFieldListMessage
        '
        Me.lblAttributeFieldListMessage.AutoSize = True
        Me.lblAttributeFieldListMessage.ForeColor = System.Drawing.Color.ForestGreen
        Me.lblAttributeFieldListMessage.Location = New System.Drawing.Point(369, 118)
        Me.lblAttributeFieldListMessage.Name = "lblAttributeFieldListMessage"
        Me.lblAttributeFieldListMessage.Size = New System.Drawing.Size(194, 13)
        Me.lblAttributeFieldListMessage.TabIndex = 69
        Me.lblAttributeFieldListMessage.Text = "Validating Attribute Field Name..."
        Me.lblAttributeFieldListMessage.Visible = False
        '
        'cbAttributeValueToAllocate
        '
        Me.cbAttributeValueToAllocate.Enabled = False
        Me.cbAttributeValueToAllocate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbAttributeValueToAllocate.FormattingEnabled = True
        Me.cbAttributeValueToAllocate.Location = New System.Drawing.Point(177, 112)
        Me.cbAttributeValueToAllocate.Name = "cbAttributeValueToAllocate"
        Me.cbAttributeValueToAllocate.Size = New System.Drawing.Size(165, 21)
        Me.cbAttributeValueToAllocate.TabIndex = 68
        '
        'lblAttributeValueToAllocate
        '
        Me.lblAttributeValueToAllocate.AutoSize = True
        Me.lblAttributeValueToAllocate.Enabled = False
        Me.lblAttributeValueToAllocate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAttributeValueToAllocate.Location = New System.Drawing.Point(8, 120)
        Me.lblAttributeValueToAllocate.Name = "lblAttributeValueToAllocate"
        Me.lblAttributeValueToAllocate.Size = New System.Drawing.Size(150, 13)
        Me.lblAttributeValueToAllocate.TabIndex = 67
        Me.lblAttributeValueToAllocate.Text = "Attribute To Be Allocated"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 13)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "File  (other raster format)"
        '
        'txtAttributeDataFile
        '
        Me.txtAttributeDataFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAttributeDataFile.Location = New System.Drawing.Point(6, 79)
        Me.txtAttributeDataFile.Name = "txtAttributeDataFile"
        Me.txtAttributeDataFile.Size = New System.Drawing.Size(492, 20)
        Me.txtAttributeDataFile.TabIndex = 12
        '
        'btnAttributeDataFileBrowse
        '
        Me.btnAttributeDataFileBrowse.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnAttributeDataFileBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAttributeDataFileBrowse.Image = CType(resources.GetObject("btnAttributeDataFileBrowse.Image"), System.Drawing.Image)
        Me.btnAttributeDataFileBrowse.Location = New System.Drawing.Point(514, 64)
        Me.btnAttributeDataFileBrowse.Name = "btnAttributeDataFileBrowse"
        Me.btnAttributeDataFileBrowse.Size = New System.Drawing.Size(56, 38)
        Me.btnAttributeDataFileBrowse.TabIndex = 13
        Me.btnAttributeDataFileBrowse.Text = "Browse"
        Me.btnAttributeDataFileBrowse.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'sfdlgAllocationFile
        '
        Me.sfdlgAllocationFile.OverwritePrompt = False
        '
        'lblProcessing
        '
        Me.lblProcessing.AutoSize = True
        Me.lblProcessing.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessing.ForeColor = System.Drawing.Color.Yellow
        Me.lblProcessing.Location = New System.Drawing.Point(125, 720)
        Me.lblProcessing.Name = "lblProcessing"
        Me.lblProcessing.Size = New System.Drawing.Size(395, 20)
        Me.lblProcessing.TabIndex = 29
        Me.lblProcessing.Text = "Processing Raster Attribute Data, Please Wait..."
        Me.lblProcessing.Visible = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmAllocate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(658, 758)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblProcessing)
        Me.Controls.Add(Me.btnAllocate)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmAllocate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CA3TV2 - Allocate"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgvContinuousAtt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpbxGridType.ResumeLayout(False)
        Me.grpbxGridType.PerformLayout()
        CType(Me.dgvCategoricalAtt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnAllocate As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAllocationFileBrowse As System.Windows.Forms.Button
    Friend WithEvents txtAllocationFile As System.Windows.Forms.TextBox
    Friend WithEvents lblDataGridView As System.Windows.Forms.Label
    Friend WithEvents lblAttributeData As System.Windows.Forms.Label
    Friend WithEvents btnAttributeDataBrowse As System.Windows.Forms.Button
    Friend WithEvents txtAttributeData As System.Windows.Forms.TextBox
    Friend WithEvents lblAllocateOutputFile As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdlgAllocationFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents rbGridTypeN As System.Windows.Forms.RadioButton
    Friend WithEvents grpbxGridType As System.Windows.Forms.GroupBox
    Friend WithEvents rbGridTypeC As System.Windows.Forms.RadioButton
    Friend WithEvents dgvContinuousAtt As System.Windows.Forms.DataGridView
    Friend WithEvents dgvCategoricalAtt As System.Windows.Forms.DataGridView
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblProcessing As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents nFieldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents nAvg As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents nMax As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents nMin As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents nSum As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cFieldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cArea As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cPercent As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnNHDPlusCatchmentBrowse As System.Windows.Forms.Button
    Friend WithEvents txtNHDPlusCatchments As System.Windows.Forms.TextBox
    Friend WithEvents lblTempWorkpath As System.Windows.Forms.Label
    Friend WithEvents btnTempWorkPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtTempWorkPath As System.Windows.Forms.TextBox
    Friend WithEvents lblNHDPlusGlobalDataPath As System.Windows.Forms.Label
    Friend WithEvents btnGlobalDataPathBrowse As System.Windows.Forms.Button
    Friend WithEvents txtGlobalDataPath As System.Windows.Forms.TextBox
    Friend WithEvents lblNHDPlusAttributes As System.Windows.Forms.Label
    Friend WithEvents btnNHDPlusAttributesBrowse As System.Windows.Forms.Button
    Friend WithEvents txtNHDPlusAttributes As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAttributeDataFile As System.Windows.Forms.TextBox
    Friend WithEvents btnAttributeDataFileBrowse As System.Windows.Forms.Button
    Friend WithEvents btnClearAttributeSetup As System.Windows.Forms.Button
    Friend WithEvents lblVPUId As System.Windows.Forms.Label
    Friend WithEvents cbVPUId As System.Windows.Forms.ComboBox
    Friend WithEvents cbAttributeValueToAllocate As System.Windows.Forms.ComboBox
    Friend WithEvents lblAttributeValueToAllocate As System.Windows.Forms.Label
    Friend WithEvents lblAttributeFieldListMessage As System.Windows.Forms.Label
End Class
