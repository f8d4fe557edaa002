' Runs the allocation step from a Windows form. It loads saved settings from the calling main form
' and lets the user choose and check the input paths, the raster attribute, the VPU and the
' per-value output setup. It then hands these to a CA3TCAAT.clsCA3TCAAT object, whose return code
' and message decide what is reported and logged. Settings live on the main form object given to
' the constructor, so handlers write accepted values back to it and the next load reads them. The
' Validating handlers run on focus changes and are also called directly by the allocate button,
' with two shared flags switching them between an ignore prompt and a plain message.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.geodatabase
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO
Imports System.Data.OleDb

''' <summary>
''' The form keeps only a few flags of its own. Every value a user accepts is written straight to
''' the main form instance, and that instance also decides at load which raster type, lists and
''' paths are shown.
''' </summary>
Public Class frmAllocate
    ''' <summary>
    ''' Main form passed to the constructor. The Load, Validating, KeyPress and browse handlers read
    ''' and write its properties, and FormClosing re-enables its three labels.
    ''' </summary>
    Dim cf_frmMain As frmMain
    Dim toolTip1 As New ToolTip()
    ''' <summary>
    ''' Gate for every Validating handler. It is False until Load finishes and is set False again by
    ''' the Exit button, so focus changes while the form opens or closes run no path checks and show
    ''' no prompts.
    ''' </summary>
    Dim blnValidateFile As Boolean
    Dim strRegionToAllocate As String
    Dim blnAttributeGrid As Boolean
    ''' <summary>
    ''' Set True by any Validating handler that finds an error. btnAllocate clears it before calling
    ''' a handler directly and stops the run when it comes back True.
    ''' </summary>
    Dim blnExitSub As Boolean = False
    ''' <summary>
    ''' When True, a failing Validating handler cancels the focus change, marks the control with
    ''' ErrorProvider1 and asks whether to ignore the error. btnAllocate sets it False around its
    ''' direct calls so the handlers only show the message.
    ''' </summary>
    Dim blnAllowIgnore As Boolean = True
    ''' <summary>
    ''' Path used for the last field-list lookup in cbAttributeValueToAllocate_Click. A new lookup
    ''' runs only when the attribute path differs from it, ignoring case and surrounding spaces, or
    ''' when the list is empty.
    ''' </summary>
    Dim strLastAttributePath As String
    ''' <summary>
    ''' License initializer created in Load. It is shut down before the allocation object runs and
    ''' again in FormClosing.
    ''' </summary>
    Dim pAO As ESRI.ArcGIS.esriSystem.IAoInitialize = Nothing
    ''' <summary>
    ''' Created on first need by the attribute combo handlers and used there for Exists.
    ''' MarshalObject releases it and resets it to Nothing, so the next lookup builds a new one.
    ''' </summary>
    Dim GP As ESRI.ArcGIS.Geoprocessing.GeoProcessor = Nothing
    Public Sub New(ByVal newCallingForm As frmMain)
        InitializeComponent()
        ' Keep the caller. Load dereferences it at once.
        cf_frmMain = newCallingForm
    End Sub

    ''' <summary>
    ''' Restores the form from the main form's saved state in a fixed order. It binds and checks out
    ''' an ArcGIS license, drops saved attribute paths that no longer exist, and decides file versus
    ''' grid input by whether the path contains a dot. It then fills the VPU list, enables the
    ''' global data path only for supercatchment VPUs, and rebuilds the attribute setup grids from
    ''' the saved comma lists. blnValidateFile is turned on last so the Validating handlers stay
    ''' quiet while controls are filled.
    ''' </summary>
    Private Sub frmAllocate_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim strValueList() As String
        Dim strFieldNameList() As String
        Dim blnEsriPassed As Boolean = False
        Dim intValue As Integer
        Dim intRow As Integer
        Dim intEsriEngineEdu As Integer = 60
        Dim intEsriEngine As Integer = 50
        Dim intEsriEngineBasic As Integer = 40
        ' Binding is attempted only when no runtime is active yet; Initialize below runs against
        ' the bound runtime.
        If (ESRI.ArcGIS.RuntimeManager.ActiveRuntime Is Nothing) Then
            ESRI.ArcGIS.RuntimeManager.BindLicense(ESRI.ArcGIS.ProductCode.EngineOrDesktop)
        End If

        pAO = New ESRI.ArcGIS.esriSystem.AoInitialize()
        ' The three product codes are tried in the order of the locals above, and the first call
        ' that returns a checked-out status is kept. If none is checked out, the user is told and
        ' loading continues.
        Dim ReturnCode = pAO.Initialize(intEsriEngineEdu)
        If ReturnCode <> esriLicenseStatus.esriLicenseCheckedOut Then
            ReturnCode = pAO.Initialize(intEsriEngine)
            If ReturnCode <> esriLicenseStatus.esriLicenseCheckedOut Then
                ReturnCode = pAO.Initialize(intEsriEngineBasic)
            End If
        End If
        'Check the current license level 
        If ReturnCode = esriLicenseStatus.esriLicenseCheckedOut Then

            If (ReturnCode = esriLicenseStatus.esriLicenseCheckedOut) Then
                blnEsriPassed = True
            End If
        Else
            blnEsriPassed = False
            MsgBox(" Unable to initialize ArcGIS with ArcInfo (Advanced), ArcEditor (Standard), or ArcView (Basic)")
        End If

        ' Tooltip timings are in milliseconds: a tip shows after one second, stays five seconds
        ' and reappears after half a second when moving between controls.
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 1000
        toolTip1.ReshowDelay = 500
        toolTip1.ShowAlways = True


        ' A saved attribute file, meaning anything other than empty or the literal "Unknown",
        ' selects the file-input tooltips. If that file has vanished, the file, the path and the
        ' chosen field are all cleared, so nothing stale reaches the text boxes below.
        If cf_frmMain.AttributeFile <> "Unknown" And cf_frmMain.AttributeFile <> "" Then
            toolTip1.SetToolTip(txtAttributeData, "Enter the path\file name that contains the Attribute Data.")
            toolTip1.SetToolTip(btnAttributeDataBrowse, "Browse to the file name that contains the Attribute Data")

            If My.Computer.FileSystem.FileExists(cf_frmMain.AttributeFile) = False Then
                cf_frmMain.AttributeFile = ""
                cf_frmMain.AttributePath = ""
                cf_frmMain.AttributeToBeAllocated = ""
            End If

        Else
            toolTip1.SetToolTip(txtAttributeData, "Enter the path and workspace name that contains the input Attribute Grid.")
            toolTip1.SetToolTip(btnAttributeDataBrowse, "Browse to the workspace that contains the input Attribute Grid.")

            ' With no saved file, the path is checked as a file when it contains a dot and as a
            ' folder otherwise, and a missing target clears the path and the field. Example:
            ' D:\grids\lcgrid has no dot, so it is tested with DirectoryExists.
            If cf_frmMain.AttributePath.Contains(".") Then
                If My.Computer.FileSystem.FileExists(cf_frmMain.AttributePath) = False Then
                    cf_frmMain.AttributePath = ""
                    cf_frmMain.AttributeToBeAllocated = ""
                End If


            Else
                If My.Computer.FileSystem.DirectoryExists(cf_frmMain.AttributePath) = False Then
                    cf_frmMain.AttributePath = ""
                    cf_frmMain.AttributeToBeAllocated = ""
                End If

            End If
        End If

        ' The same dot rule routes the saved path. No dot fills the grid workspace box and a dot
        ' fills the data-file box, and the other box is emptied so only one input shows.
        If cf_frmMain.AttributePath.Contains(".") = False Then
            txtAttributeData.Text = cf_frmMain.AttributePath
            txtAttributeDataFile.Text = ""
            blnAttributeGrid = False
        Else
            txtAttributeDataFile.Text = cf_frmMain.AttributePath
            txtAttributeData.Text = ""
            blnAttributeGrid = True
        End If



        txtGlobalDataPath.Text = cf_frmMain.NHDPlusGlobalDataPath
        txtNHDPlusCatchments.Text = cf_frmMain.NHDPlusCatchmentPath
        txtNHDPlusAttributes.Text = cf_frmMain.NHDPlusAttributePath
        ' Seeds the last-lookup path with the NHDPlus attributes path rather than the raster path,
        ' so the first click on the field combo normally finds a difference and loads a fresh
        ' field list.
        strLastAttributePath = cf_frmMain.NHDPlusAttributePath

        ' Both branches enable the combo. The saved field name is restored only when an attribute
        ' path is known; otherwise the box starts empty.
        If cf_frmMain.AttributePath.Trim.ToUpper <> "UNKNOWN" And cf_frmMain.AttributePath.Trim.ToUpper <> "" Then
            cbAttributeValueToAllocate.Text = cf_frmMain.AttributeToBeAllocated
            cbAttributeValueToAllocate.Enabled = True
            lblAttributeValueToAllocate.Enabled = True
        Else
            cbAttributeValueToAllocate.Text = ""
            cbAttributeValueToAllocate.Enabled = True
            lblAttributeValueToAllocate.Enabled = True
        End If

        txtTempWorkPath.Text = cf_frmMain.TempWorkAreaPath
        txtAllocationFile.Text = cf_frmMain.AllocationFile

        toolTip1.SetToolTip(rbGridTypeN, "Click if input contains a Continuous attribute.")
        toolTip1.SetToolTip(rbGridTypeC, "Click if input contains a Categorical attribute.")
        toolTip1.SetToolTip(txtAllocationFile, "Enter the path\file name for the Allocation Output Text File.")
        toolTip1.SetToolTip(btnAllocationFileBrowse, "Browse to the Allocation Output Text File.")
        toolTip1.SetToolTip(txtGlobalDataPath, "Enter the path for the NHDPlus Global Data.")
        toolTip1.SetToolTip(btnGlobalDataPathBrowse, "Browse to the NHDPlus Global Data Path.")
        toolTip1.SetToolTip(txtNHDPlusCatchments, "Enter the path to the NHDPlus Catchment.")
        toolTip1.SetToolTip(btnNHDPlusCatchmentBrowse, "Browse to the NHDPlus Catchment Path.")
        toolTip1.SetToolTip(txtNHDPlusAttributes, "Enter the path to the NHDPlus Attributes (ex. PlusFlowlineVAA.dbf and PlusFlow.dbf).")
        toolTip1.SetToolTip(btnNHDPlusAttributesBrowse, "Browse to the NHDPlus Attributes Path (ex. PlusFlowlineVAA.dbf and PlusFlow.dbf).")
        toolTip1.SetToolTip(txtTempWorkPath, "Enter the path to the Temporary Work Path.")
        toolTip1.SetToolTip(btnTempWorkPathBrowse, "Browse to the Temporary Work Path.")
        toolTip1.SetToolTip(btnAllocate, "Run Allocation Process.")
        toolTip1.SetToolTip(cbAttributeValueToAllocate, "Select the attribute within your raster attribute data to allocate.")
        ' The continuous grid works from a single row 0. This adds that row, and btnAllocate and
        ' btnClearAttributeSetup rely on it being there.
        dgvContinuousAtt.Rows.Add()

        ' The radio buttons are set from the saved raster type. When the value changes this raises
        ' rbGridTypeN_CheckedChanged, which writes the same choice back to the main form.
        If cf_frmMain.GridTypeNchecked = True Then
            rbGridTypeN.Checked = True
            rbGridTypeC.Checked = False
        Else
            rbGridTypeN.Checked = False
            rbGridTypeC.Checked = True
        End If
        ' Missing ini keywords only warn here. btnAllocate repeats these two checks and refuses to
        ' run when either fails.
        If cf_frmMain.ValidVPUs.Trim.ToUpper = "UNKNOWN" Or cf_frmMain.ValidVPUs = "" Then
            MsgBox("FRMAL016:  CA3TV2.ini in your application folder must contain a ValidVPUs keyword with a comma delimited list of VPUs.")
        End If
        If cf_frmMain.SuperCatch.Trim.ToUpper = "UNKNOWN" Or cf_frmMain.SuperCatch = "" Then
            MsgBox("FRMAL017:  CA3TV2.ini in your application folder must contain a SuperCatch keyword with a comma delimited list of VPUs containing Supercatchments.")
        End If
        If cf_frmMain.ValidVPUs.Trim.ToUpper <> "UNKNOWN" And cf_frmMain.ValidVPUs <> "" Then
            cbVPUId.Items.Clear()
            ' Split keeps surrounding spaces, so a list written as "01, 02" yields the item " 02".
            ' cbVPUId_Validating will then not match a typed "02" against it.
            cbVPUId.Items.AddRange(Split(cf_frmMain.ValidVPUs, ","))
        End If
        cbVPUId.Text = cf_frmMain.VPUId

        Dim arrSuperCatchVPU() As String
        ' Supercatchment use is an exact match of the trimmed, upper-cased VPU text against the
        ' split SuperCatch list. Example: SuperCatch "10U,10L" with VPU "10u" gives "10U" at index
        ' 0, so supercatchments are used and the global data path controls are enabled. The three
        ' cbVPUId handlers repeat this test.
        arrSuperCatchVPU = Split(cf_frmMain.SuperCatch, ",")
        If Array.IndexOf(arrSuperCatchVPU, cbVPUId.Text.Trim.ToUpper) > -1 Then
            cf_frmMain.UseSuperCatchments = True
            txtGlobalDataPath.Enabled = True
            lblNHDPlusGlobalDataPath.Enabled = True
            btnGlobalDataPathBrowse.Enabled = True
        Else
            cf_frmMain.UseSuperCatchments = False
            txtGlobalDataPath.Enabled = False
            lblNHDPlusGlobalDataPath.Enabled = False
            btnGlobalDataPathBrowse.Enabled = False
        End If

        If rbGridTypeN.Checked = True Then
            lblDataGridView.Text = "Continuous Attribute Setup"
            dgvContinuousAtt.Visible = True
            dgvCategoricalAtt.Visible = False

        Else
            lblDataGridView.Text = "Categorical Attribute Setup"
            dgvContinuousAtt.Visible = False
            dgvCategoricalAtt.Visible = True
        End If

        ' For continuous setup, each output letter found anywhere in OutputTypeList ticks its box:
        ' V for nAvg, X for nMax, N for nMin and S for nSum. Example: a saved "VS" ticks nAvg and
        ' nSum only.
        If cf_frmMain.GridTypeNchecked = True Then

            strFieldNameList = cf_frmMain.FieldNameList.Split(",")

            ' Every pass writes row 0, so when the saved list holds several names the row ends up
            ' with the last one.
            For intValue = 0 To strFieldNameList.Length - 1

                dgvContinuousAtt.Rows(0).Cells("nFieldName").Value = strFieldNameList(intValue)
                If InStr(cf_frmMain.OutputTypeList, "V") > 0 Then
                    dgvContinuousAtt.Rows(0).Cells("nAvg").Value = True
                Else
                    dgvContinuousAtt.Rows(0).Cells("nAvg").Value = False
                End If

                If InStr(cf_frmMain.OutputTypeList, "X") > 0 Then
                    dgvContinuousAtt.Rows(0).Cells("nMax").Value = True
                Else
                    dgvContinuousAtt.Rows(0).Cells("nMax").Value = False
                End If

                If InStr(cf_frmMain.OutputTypeList, "N") > 0 Then
                    dgvContinuousAtt.Rows(0).Cells("nMin").Value = True
                Else
                    dgvContinuousAtt.Rows(0).Cells("nMin").Value = False
                End If

                If InStr(cf_frmMain.OutputTypeList, "S") > 0 Then
                    dgvContinuousAtt.Rows(0).Cells("nSum").Value = True
                Else
                    dgvContinuousAtt.Rows(0).Cells("nSum").Value = False
                End If

            Next
        Else
            ' For categorical setup, one row is added per saved value and paired by index with the
            ' field-name list. The field list therefore needs at least as many entries as the
            ' value list.
            strValueList = cf_frmMain.ValueList.Split(",")
            strFieldNameList = cf_frmMain.FieldNameList.Split(",")
            For intValue = 0 To strValueList.Length - 1
                intRow = dgvCategoricalAtt.Rows.Add

                dgvCategoricalAtt.Rows(intRow).Cells("cValue").Value = strValueList(intValue)
                dgvCategoricalAtt.Rows(intRow).Cells("cFieldName").Value = strFieldNameList(intValue)
                ' The flags come from the whole list, not per row. A saved "AP,A" contains both
                ' letters, so every restored row gets both Area and Percent ticked.
                If InStr(cf_frmMain.OutputTypeList, "A") > 0 Then
                    dgvCategoricalAtt.Rows(intRow).Cells("cArea").Value = True
                Else
                    dgvCategoricalAtt.Rows(intRow).Cells("cArea").Value = False
                End If

                If InStr(cf_frmMain.OutputTypeList, "P") > 0 Then
                    dgvCategoricalAtt.Rows(intRow).Cells("cPercent").Value = True
                Else
                    dgvCategoricalAtt.Rows(intRow).Cells("cPercent").Value = False
                End If
            Next
        End If
        ' Validation is enabled only after all boxes hold their restored text. The main form's
        ' three entries are then disabled until FormClosing turns them back on.
        blnValidateFile = True
        cf_frmMain.lblAllocate.Enabled = False
        cf_frmMain.lblAppend.Enabled = False
        cf_frmMain.lblAccumulate.Enabled = False

    End Sub

    ''' <summary>
    ''' Keeps the main form's raster type in step with the radio button and shows only the matching
    ''' grid. btnAllocate later reads whichever grid GridTypeNchecked names.
    ''' </summary>
    Private Sub rbGridTypeN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGridTypeN.CheckedChanged
        If rbGridTypeN.Checked = True Then
            lblDataGridView.Text = "Continuous Attribute Setup"
            dgvContinuousAtt.Visible = True
            dgvCategoricalAtt.Visible = False
            cf_frmMain.GridTypeNchecked = True
            toolTip1.SetToolTip(lblDataGridView, "Enter a field name for the attribute contained in the attribute data and select one or more desired output types")
        Else
            lblDataGridView.Text = "Categorical Attribute Setup"
            dgvContinuousAtt.Visible = False
            dgvCategoricalAtt.Visible = True
            cf_frmMain.GridTypeNchecked = False
            toolTip1.SetToolTip(lblDataGridView, "Enter a field name for each value in the attribute data and select one or both output types for each value")
        End If
    End Sub

    Private Sub txtAttributeData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAttributeData.KeyPress

        ' Enter or Tab commits the GRID folder only while its box holds text. It then
        ' replaces the file choice and resets the field to "VALUE".
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Then
            If txtAttributeData.Text > "" Then

                If Not My.Computer.FileSystem.DirectoryExists(txtAttributeData.Text) Then
                    MsgBox("FRMAL011:  The Raster Attribute Data ESRI GRID (" & txtAttributeData.Text & ") workspace does not exist.")
                    Exit Sub
                ElseIf InStr(txtAttributeData.Text, " ") > 0 Then
                    MsgBox("FRMAL012:  The Raster Attribute Data ESRI GRID path contains at least one space. Please rename it so there are no spaces.")
                    Exit Sub
                End If

                cf_frmMain.AttributePath = txtAttributeData.Text
                cf_frmMain.AttributeFile = ""
                If txtAttributeDataFile.Text > "" Then
                    txtAttributeDataFile.Text = ""
                End If
                lblAttributeValueToAllocate.Enabled = True
                cbAttributeValueToAllocate.Enabled = True
                cbAttributeValueToAllocate.Text = "VALUE"
                blnAttributeGrid = True
            End If
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs when the grid workspace box loses focus or when btnAllocate calls it directly, and an
    ''' empty box is left alone. The missing-folder and space checks run in order, and a later
    ''' failure replaces the earlier message, so a missing path that has a space reports the space.
    ''' On success the grid becomes the attribute input and AttributeFile is cleared. When the file
    ''' box held text it is emptied and the field is reset to VALUE, and an empty field also becomes
    ''' VALUE.
    ''' </summary>
    Private Sub txtAttributeData_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAttributeData.Validating

        Dim errortext As String

        If blnValidateFile = True Then
            errortext = ""
            If txtAttributeData.Text > "" Then

                If txtAttributeData.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtAttributeData.Text) Then
                    errortext = "FRMAL011:  The Raster Attribute Data ESRI GRID (" & txtAttributeData.Text & ") workspace does not exist."

                End If
                If InStr(txtAttributeData.Text, " ") > 0 Then
                    errortext = "FRMAL012:  The Raster Attribute Data ESRI GRID path contains at least one space. Please rename it so there are no spaces."
                End If
                blnAttributeGrid = True

                If errortext = "" Then
                    cf_frmMain.AttributePath = txtAttributeData.Text
                    cf_frmMain.AttributeFile = ""
                    blnAttributeGrid = True
                    If txtAttributeDataFile.Text > "" Then
                        cbAttributeValueToAllocate.Text = "VALUE"
                        txtAttributeDataFile.Text = ""
                    End If
                    If cbAttributeValueToAllocate.Text = "" Then
                        cbAttributeValueToAllocate.Text = "VALUE"
                    End If

                Else

                    ' This error path is shared by all Validating handlers. blnExitSub reports the
                    ' failure to btnAllocate. With blnAllowIgnore on, focus is held and a Yes
                    ' answer clears the marker and lets focus leave without storing the value;
                    ' with it off, only the message is shown.
                    blnExitSub = True
                    If blnAllowIgnore = True Then
                        e.Cancel = True
                        txtAttributeData.Select(0, txtAttributeData.Text.Length)
                        ErrorProvider1.SetError(txtAttributeData, errortext)
                        Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                        If intResponse = vbYes Then
                            intResponse = Nothing
                            ErrorProvider1.Clear()
                            e.Cancel = False
                        End If
                        intResponse = Nothing
                    Else
                        MsgBox(errortext)
                    End If
                End If
                errortext = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the error marker once focus has left, including after an ignored error.
    ''' </summary>
    Private Sub txtAttributeData_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAttributeData.Validated
        ErrorProvider1.SetError(txtAttributeData, "")
    End Sub

    ''' <summary>
    ''' The chosen folder fills the box first, so a path with a space stays visible but is not
    ''' stored on the main form. An accepted folder replaces the data-file choice and resets the
    ''' field to VALUE. AttributeFile is not touched here; btnAllocate clears it whenever the grid
    ''' box has text.
    ''' </summary>
    Private Sub btnAttributeDataBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttributeDataBrowse.Click

        FolderBrowserDialog1.Description = "Select the workspace that contains the Raster Attribute Data ESRI GRID."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False

        If (FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtAttributeData.Text = FolderBrowserDialog1.SelectedPath
            If InStr(txtAttributeData.Text, " ") > 0 Then
                MsgBox("FRMAL012:  The path of your Raster Attribute Data ESRI GRID contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            End If

            cf_frmMain.AttributePath = FolderBrowserDialog1.SelectedPath
            txtAttributeDataFile.Text = ""
            blnAttributeGrid = True
            lblAttributeValueToAllocate.Enabled = True
            cbAttributeValueToAllocate.Enabled = True
            cbAttributeValueToAllocate.Text = "VALUE"
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter accepts the path only after all three checks pass in this order. Only then is the key
    ''' marked handled; any failure leaves the main form's value unchanged.
    ''' </summary>
    Private Sub txtTempWorkPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTempWorkPath.KeyPress

        If e.KeyChar = Chr(13) Then
            If Not My.Computer.FileSystem.DirectoryExists(txtTempWorkPath.Text) Then
                MsgBox("FRMAL001:  The Temporary Work Path (" & txtTempWorkPath.Text & ") does not exist.")
            ElseIf InStr(txtTempWorkPath.Text, " ") > 0 Then
                MsgBox("FRMAL002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces.")
            ElseIf Len(Trim(txtTempWorkPath.Text)) = 0 Then
                MsgBox("FRMAL003:  The Temporary Work Path must not be blank.")
            Else
                cf_frmMain.TempWorkAreaPath = txtTempWorkPath.Text
                e.Handled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' The checks run in sequence, and a later failure overwrites an earlier message. A blank box
    ''' therefore reports FRMAL003, because the existence check is skipped for blank text. A path
    ''' with a space reports FRMAL002 even when it also does not exist.
    ''' </summary>
    Private Sub txtTempWorkPath_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTempWorkPath.Validating
        Dim errortext As String
        If blnValidateFile = True Then
            errortext = ""
            If txtTempWorkPath.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtTempWorkPath.Text) Then
                errortext = "FRMAL001:  The Temporary Work Path (" & txtTempWorkPath.Text & ") does not exist."
            End If
            If InStr(txtTempWorkPath.Text, " ") > 0 Then
                errortext = "FRMAL002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces."
            End If
            If Len(Trim(txtTempWorkPath.Text)) = 0 Then
                errortext = "FRMAL003:  The Temporary Work Path must not be blank."
            End If

            If errortext = "" Then
                cf_frmMain.TempWorkAreaPath = txtTempWorkPath.Text
            Else
                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    txtTempWorkPath.Select(0, txtTempWorkPath.Text.Length)
                    ErrorProvider1.SetError(txtTempWorkPath, errortext)
                    Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If intResponse = vbYes Then
                        intResponse = Nothing
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If
                    intResponse = Nothing
                Else
                    MsgBox(errortext)
                End If
            End If
            errortext = Nothing

        End If

    End Sub
    Private Sub txtTempWorkPath_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTempWorkPath.Validated
        ErrorProvider1.SetError(txtTempWorkPath, "")
    End Sub

    ''' <summary>
    ''' The shared folder dialog is reconfigured on each use. Only a selection without spaces is
    ''' stored, while the box shows whatever was picked.
    ''' </summary>
    Private Sub btnTempWorkPathBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTempWorkPathBrowse.Click

        FolderBrowserDialog1.Description = "Select the Temporary Work Path."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False
        If (FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtTempWorkPath.Text = FolderBrowserDialog1.SelectedPath
            If InStr(txtTempWorkPath.Text, " ") > 0 Then
                MsgBox("FRMAL002:  The Temporary Work Path contains at least one space. Please rename it so there are no spaces.")
            Else
                cf_frmMain.TempWorkAreaPath = FolderBrowserDialog1.SelectedPath
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter check for the supercatchment data. Besides being non-blank, existing and free of
    ''' spaces, the folder must hold a Supercatchments subfolder containing SuperCatchments.dbf. The
    ''' first check that fails, in this order, is the one shown.
    ''' </summary>
    Private Sub txtGlobalDataPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGlobalDataPath.KeyPress

        If e.KeyChar = Chr(13) Then
            If Len(Trim(txtGlobalDataPath.Text)) = 0 Then
                MsgBox("FRMAL021:  The NHDPlus Global Data Path must not be blank if your current VPUId is included in the list of VPUs that have supercatchments as identified by the SuperCatch keyword in CA3TV2.ini in your application folder.")
                Exit Sub
            ElseIf Not (My.Computer.FileSystem.DirectoryExists(txtGlobalDataPath.Text)) Then
                MsgBox("FRMAL019:  The NHDPlus Global Data Path (" & txtGlobalDataPath.Text & ") does not exist.")
                Exit Sub
            ElseIf InStr(txtGlobalDataPath.Text, " ") > 0 Then
                MsgBox("FRMAL020:  The NHDPlus Global Data Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            ElseIf Not My.Computer.FileSystem.DirectoryExists(txtGlobalDataPath.Text & "\Supercatchments") Or _
                   Not My.Computer.FileSystem.FileExists(txtGlobalDataPath.Text & "\Supercatchments\SuperCatchments.dbf") Then
                MsgBox("FRMAL022:  The NHDPlus Global Data Path must contain a \SuperCatchments folder which contains a supercatchments.dbf table")
                Exit Sub
            End If

            cf_frmMain.NHDPlusGlobalDataPath = txtGlobalDataPath.Text
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same overwrite rule as the other Validating handlers, but blank is checked last, so
    ''' a blank box reports FRMAL021 even though the subfolder check also fails for it. btnAllocate
    ''' calls this only when the current VPU uses supercatchments.
    ''' </summary>
    Private Sub txtGlobalDataPath_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtGlobalDataPath.Validating
        Dim errortext As String
        If blnValidateFile = True Then
            errortext = ""
            If txtGlobalDataPath.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtGlobalDataPath.Text) Then
                errortext = "FRMAL019:  The NHDPlus Global Data Path (" & txtGlobalDataPath.Text & ") does not exist."
            End If
            If InStr(txtGlobalDataPath.Text, " ") > 0 Then
                errortext = "FRMAL020:  The NHDPlus Global Data Path contains at least one space. Please rename it so there are no spaces."
            End If
            If Not My.Computer.FileSystem.DirectoryExists(txtGlobalDataPath.Text & "\Supercatchments") Or _
                    Not My.Computer.FileSystem.FileExists(txtGlobalDataPath.Text & "\Supercatchments\SuperCatchments.dbf") Then
                errortext = "FRMAL022:  The NHDPlus Global Data Path must contain a \SuperCatchments folder which contains a supercatchments.dbf table"
            End If

            If Len(Trim(txtGlobalDataPath.Text)) = 0 Then
                errortext = "FRMAL021:  The NHDPlus Global Data Path must not be blank if your current VPUId is included in the list of VPUs that have supercatchments as identified by the SuperCatch keyword in CA3TV2.ini in your application folder."

            End If


            If errortext = "" Then
                cf_frmMain.NHDPlusGlobalDataPath = txtGlobalDataPath.Text
            Else
                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    txtGlobalDataPath.Select(0, txtGlobalDataPath.Text.Length)
                    ErrorProvider1.SetError(txtGlobalDataPath, errortext)
                    Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If intResponse = vbYes Then
                        intResponse = Nothing
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If
                    intResponse = Nothing
                Else
                    MsgBox(errortext)
                End If
            End If
            errortext = Nothing

        End If
    End Sub
    Private Sub txtNHDPlusGlobalDataPath_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGlobalDataPath.Validated
        ErrorProvider1.SetError(txtGlobalDataPath, "")
    End Sub


    Private Sub btnGlobalDataPathBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGlobalDataPathBrowse.Click

        FolderBrowserDialog1.Description = "Select the NHDPlus Global Data Path."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False
        If (FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtGlobalDataPath.Text = FolderBrowserDialog1.SelectedPath
            If InStr(txtGlobalDataPath.Text, " ") > 0 Then
                MsgBox("FRMAL020:  The NHDPlus Global Data contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            Else
                cf_frmMain.NHDPlusGlobalDataPath = FolderBrowserDialog1.SelectedPath
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Follows the same Enter pattern as the work path: the first failing check is shown, and only
    ''' an accepted path is stored and the key marked handled.
    ''' </summary>
    Private Sub txtNHDPlusCatchments_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNHDPlusCatchments.KeyPress

        If e.KeyChar = Chr(13) Then
            If Not My.Computer.FileSystem.DirectoryExists(txtNHDPlusCatchments.Text) Then
                MsgBox("FRMAL008:  The NHDPlus Catchment Path (" & txtNHDPlusCatchments.Text & ") does not exist.")
            ElseIf InStr(txtNHDPlusCatchments.Text, " ") > 0 Then
                MsgBox("FRMAL009:  The NHDPlus Catchment Path contains at least one space. Please rename it so there are no spaces.")
            ElseIf Len(Trim(txtNHDPlusCatchments.Text)) = 0 Then
                MsgBox("FRMAL010:  The NHDPlus Catchment Path must not be blank.")
            Else
                cf_frmMain.NHDPlusCatchmentPath = txtNHDPlusCatchments.Text
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtNHDPlusCatchments_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNHDPlusCatchments.Validating

        Dim errortext As String
        If blnValidateFile = True Then
            errortext = ""
            If txtNHDPlusCatchments.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtNHDPlusCatchments.Text) Then
                errortext = "FRMAL008:  The NHDPlus Catchment Path (" & txtNHDPlusCatchments.Text & ") does not exist."
            End If
            If InStr(txtNHDPlusCatchments.Text, " ") > 0 Then
                errortext = "FRMAL009:  The NHDPlus Catchment Path contains at least one space. Please rename it so there are no spaces."
            End If
            If Len(Trim(txtNHDPlusCatchments.Text)) = 0 Then
                errortext = "FRMAL010:  The NHDPlus Catchment Path must not be blank."
            End If

            If errortext = "" Then
                cf_frmMain.NHDPlusCatchmentPath = txtNHDPlusCatchments.Text
            Else
                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    txtNHDPlusCatchments.Select(0, txtNHDPlusCatchments.Text.Length)
                    ErrorProvider1.SetError(txtNHDPlusCatchments, errortext)
                    Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If intResponse = vbYes Then
                        intResponse = Nothing
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If
                    intResponse = Nothing
                Else
                    MsgBox(errortext)
                End If
            End If
            errortext = Nothing
        End If
    End Sub
    Private Sub txtNHDPlusCatchments_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNHDPlusCatchments.Validated
        ErrorProvider1.SetError(txtNHDPlusCatchments, "")
    End Sub

    Private Sub btnNHDPlusCatchmentsBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNHDPlusCatchmentBrowse.Click

        FolderBrowserDialog1.Description = "Select the NHDPlus Catchment Path."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False
        If (FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtNHDPlusCatchments.Text = FolderBrowserDialog1.SelectedPath
            If InStr(txtNHDPlusCatchments.Text, " ") > 0 Then
                MsgBox("FRMAL008:  The NHDPlus Catchment Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            Else
                cf_frmMain.NHDPlusCatchmentPath = FolderBrowserDialog1.SelectedPath
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter check for the attributes folder. It must be non-blank, exist, contain no space and
    ''' hold PlusFlowlineVAA.dbf, tested in that order with the first failure shown.
    ''' </summary>
    Private Sub txtNHDPlusAttributes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNHDPlusAttributes.KeyPress

        If e.KeyChar = Chr(13) Then
            If Len(Trim(txtNHDPlusAttributes.Text)) = 0 Then
                MsgBox("FRMAL006:  The NHDPlus Attributes Path must not be blank.")
                Exit Sub
            ElseIf Not (My.Computer.FileSystem.DirectoryExists(txtNHDPlusAttributes.Text)) Then
                MsgBox("FRMAL004:  The NHDPlus Attributes Path (" & txtNHDPlusAttributes.Text & ") does not exist.")
                Exit Sub
            ElseIf InStr(txtNHDPlusAttributes.Text, " ") > 0 Then
                MsgBox("FRMAL005:  The NHDPlus Attributes Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            ElseIf Len(Trim(txtNHDPlusAttributes.Text)) = 0 Then
                MsgBox("FRMAL006:  The NHDPlus Attributes Path must not be blank.")
                Exit Sub
            ElseIf Not (My.Computer.FileSystem.FileExists(txtNHDPlusAttributes.Text & "\PlusFlowlineVAA.dbf")) Then
                MsgBox("FRMAL007:  The NHDPlus Attributes Path must contain a PlusFlowlineVAA.dbf table.")
                Exit Sub
            Else
                cf_frmMain.NHDPlusAttributePath = txtNHDPlusAttributes.Text
                e.Handled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' The table check runs first here, so each later failure overwrites it. A missing folder
    ''' reports FRMAL004 rather than FRMAL007, a space reports FRMAL005, and a blank box reports
    ''' FRMAL006. Only a path that passes all four checks is stored.
    ''' </summary>
    Private Sub txtNHDPlusAttributes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNHDPlusAttributes.Validating

        Dim errortext As String
        If blnValidateFile = True Then
            errortext = ""

            If Not (My.Computer.FileSystem.FileExists(txtNHDPlusAttributes.Text & "\PlusFlowlineVAA.dbf")) Then
                errortext = "FRMAL007:  The NHDPlus Attributes Path must contain a PlusFlowlineVAA.dbf table."
            End If
            If txtNHDPlusAttributes.Text.Trim.Length > 0 And Not My.Computer.FileSystem.DirectoryExists(txtNHDPlusAttributes.Text) Then
                errortext = "FRMAL004:  The NHDPlus Attributes Path (" & txtNHDPlusAttributes.Text & ") does not exist."
            End If
            If InStr(txtNHDPlusAttributes.Text, " ") > 0 Then
                errortext = "FRMAL005:  The NHDPlus Attributes Path contains at least one space. Please rename it so there are no spaces."
            End If

            If Len(Trim(txtNHDPlusAttributes.Text)) = 0 Then
                errortext = "FRMAL006:  The NHDPlus Attributes Path must not be blank."
            End If

            If errortext = "" Then
                cf_frmMain.NHDPlusAttributePath = txtNHDPlusAttributes.Text
            Else
                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    txtNHDPlusAttributes.Select(0, txtNHDPlusAttributes.Text.Length)
                    ErrorProvider1.SetError(txtNHDPlusAttributes, errortext)
                    Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If intResponse = vbYes Then
                        intResponse = Nothing
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If
                    intResponse = Nothing
                Else
                    MsgBox(errortext)
                End If
            End If
            errortext = Nothing

        End If
    End Sub
    Private Sub txtNHDPlusAttributes_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNHDPlusAttributes.Validated
        ErrorProvider1.SetError(txtNHDPlusAttributes, "")
    End Sub

    Private Sub btnNHDPlusAttributesBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNHDPlusAttributesBrowse.Click

        FolderBrowserDialog1.Description = "Select the NHDPlus Attributes Path."
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.ShowNewFolderButton = False
        If (FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtNHDPlusAttributes.Text = FolderBrowserDialog1.SelectedPath
            If InStr(txtNHDPlusAttributes.Text, " ") > 0 Then
                MsgBox("FRMAL005:  The NHDPlus Attributes Path contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            Else
                cf_frmMain.NHDPlusAttributePath = FolderBrowserDialog1.SelectedPath
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The folder part is the text before the last directory separator, as in the Validating
    ''' handler below. Here, though, spaces are tested before blank, and the first failure is shown.
    ''' </summary>
    Private Sub txtAllocationFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAllocationFile.KeyPress
        If e.KeyChar = Chr(13) Then
            If InStr(txtAllocationFile.Text, " ") > 0 Then
                MsgBox("FRMAL023:  The path\filename of your Allocation Output Text File contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            ElseIf Len(Trim(txtAllocationFile.Text)) = 0 Then
                MsgBox("FRMAL025:  The Allocation Output Text File must not be blank.")
                Exit Sub
            ElseIf Not (My.Computer.FileSystem.DirectoryExists(Mid(txtAllocationFile.Text, 1, InStrRev(txtAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1))) Then
                MsgBox("FRMAL026:  The folder (" & Mid(txtAllocationFile.Text, 1, InStrRev(txtAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1) & ") does not exist.")
                Exit Sub
            Else

                cf_frmMain.AllocationFile = txtAllocationFile.Text
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The folder check runs only when the name is neither blank nor contains spaces. The folder is
    ''' everything before the last directory separator: C:\out\res.txt checks C:\out.
    ''' </summary>
    Private Sub txtAllocationFile_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAllocationFile.Validating

        Dim errortext As String
        If blnValidateFile = True Then
            errortext = ""
            If Len(Trim(txtAllocationFile.Text)) = 0 Then
                errortext = "FRMAL025:  The Allocation Output Text File must not be blank."
            End If
            If InStr(txtAllocationFile.Text, " ") > 0 Then
                errortext = "FRMAL023:  The path\filename of your Allocation Output Text File contains at least one space. Please rename it so there are no spaces."
            End If
            If errortext = "" And txtAllocationFile.Text.Trim.Length > 0 AndAlso Not (My.Computer.FileSystem.DirectoryExists(Mid(txtAllocationFile.Text, 1, InStrRev(txtAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1))) Then
                errortext = "FRMAL026:  The folder (" & Mid(txtAllocationFile.Text, 1, InStrRev(txtAllocationFile.Text, System.IO.Path.DirectorySeparatorChar) - 1) & ") does not exist."
            End If

            If errortext = "" Then
                cf_frmMain.AllocationFile = txtAllocationFile.Text
            Else
                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    txtAllocationFile.Select(0, txtAllocationFile.Text.Length)
                    ErrorProvider1.SetError(txtAllocationFile, errortext)
                    Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want ignore this error for now?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If intResponse = vbYes Then
                        intResponse = Nothing
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If
                    intResponse = Nothing
                Else
                    MsgBox(errortext)
                End If
            End If
            errortext = Nothing
        End If
    End Sub

    Private Sub txtAllocationFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAllocationFile.Validated
        ErrorProvider1.SetError(txtAllocationFile, "")
    End Sub

    ''' <summary>
    ''' Seeds the save dialog from the stored file, split into folder and name; with no stored file
    ''' it opens in the application folder. A chosen name with a space stays in the box but is not
    ''' stored.
    ''' </summary>
    Private Sub btnAllocationFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllocationFileBrowse.Click
        If Not cf_frmMain.AllocationFile = "" Then
            sfdlgAllocationFile.InitialDirectory = System.IO.Path.GetDirectoryName(cf_frmMain.AllocationFile)
            sfdlgAllocationFile.FileName = System.IO.Path.GetFileName(cf_frmMain.AllocationFile)
        Else
            sfdlgAllocationFile.InitialDirectory = Application.StartupPath
        End If
        sfdlgAllocationFile.Filter = "All Files|*.*"
        sfdlgAllocationFile.Title = "Please specify an Allocation Output Text File in which to save the output"
        If sfdlgAllocationFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtAllocationFile.Text = sfdlgAllocationFile.FileName
            If InStr(txtAllocationFile.Text, " ") > 0 Then
                MsgBox("FRMAL024:  The path\filename of your Allocation Output Text File contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            Else
                cf_frmMain.AllocationFile = sfdlgAllocationFile.FileName
            End If
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The row count includes the new-entry row, so the warning starts at 51 values. Example: 52
    ''' rows report 51 values and ask for 1 deletion. The added row is kept, and btnAllocate
    ''' enforces the limit before a run.
    ''' </summary>
    Private Sub dgvCategoricalAtt_UserAddedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgvCategoricalAtt.UserAddedRow
        If dgvCategoricalAtt.Rows.Count > 51 Then
            MsgBox("FRMAL027:  There is a maximum of 50 categorical values. You currently have " & dgvCategoricalAtt.Rows.Count - 1 & ". You must delete " & dgvCategoricalAtt.Rows.Count - 51 & " value(s).")
        End If
    End Sub

    ''' <summary>
    ''' Runs one allocation. Each input is rechecked by calling its handler directly with prompts
    ''' off, in order: work path, ini keywords, VPU, global data for supercatchment VPUs, NHDPlus
    ''' attributes, catchments, attribute input and attribute field. Next the setup grid becomes
    ''' comma lists and the output file and raster are checked. The allocation object is then filled
    ''' and run in a per-session folder. The result decides the message, outcome and elapsed time go
    ''' to Active.Log, and Cleanup removes temporary output unless DebugMode keeps it.
    ''' </summary>
    Private Sub btnAllocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllocate.Click

        Dim StartTime As DateTime = Now
        ' One CancelEventArgs is shared by all the direct handler calls. With blnAllowIgnore off
        ' the handlers never set Cancel, so only blnExitSub carries the result.
        Dim ecancel As New System.ComponentModel.CancelEventArgs
        Dim j As Integer
        Dim objCAAT As CA3TCAAT.clsCA3TCAAT
        Dim strValueList As String
        Dim strFieldNameList As String
        Dim strOutputTypeList As String
        Dim strTempOutputTypeList As String
        Dim ncode As Integer
        Dim errorMsg As String
        Dim strTempWorkArea As String
        Dim strAllocationTempFile As String

        ' Every check uses the same pattern: clear blnExitSub, switch prompts off, call the
        ' handler, and on failure restore blnAllowIgnore before returning so focus-driven
        ' validation prompts again.
        blnExitSub = False
        blnAllowIgnore = False
        txtTempWorkPath_Validating(txtTempWorkPath, ecancel)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        If cf_frmMain.ValidVPUs.Trim.ToUpper = "UNKNOWN" Or cf_frmMain.ValidVPUs = "" Then
            MsgBox("FRMAL016:  CA3TV2.ini in your application folder must contain a ValidVPUs keyword with a comma delimited list of VPUs.")
            Exit Sub
        End If
        If cf_frmMain.SuperCatch.Trim.ToUpper = "UNKNOWN" Or cf_frmMain.SuperCatch = "" Then
            MsgBox("FRMAL017:  CA3TV2.ini in your application folder must contain a SuperCatch keyword with a comma delimited list of VPUs containing Supercatchments.")
            Exit Sub
        End If

        blnExitSub = False
        blnAllowIgnore = False
        ' The VPU handler sets only blnExitSub and UseSuperCatchments. The VPU itself reaches the
        ' main form through cbVPUId_Validated, not here.
        cbVPUId_Validating(cbVPUId, ecancel)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        ' cbVPUId_Validating has just refreshed UseSuperCatchments, so the global data path is
        ' required only for VPUs in the SuperCatch list.
        If cf_frmMain.UseSuperCatchments = True Then
            blnExitSub = False
            blnAllowIgnore = False
            txtGlobalDataPath_Validating(txtGlobalDataPath, ecancel)
            If blnExitSub = True Then
                blnAllowIgnore = True
                blnExitSub = False
                Exit Sub
            End If
        End If
        blnExitSub = False
        blnAllowIgnore = False
        txtNHDPlusAttributes_Validating(txtNHDPlusAttributes, ecancel)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        blnExitSub = False
        blnAllowIgnore = False
        txtNHDPlusCatchments_Validating(txtNHDPlusCatchments, ecancel)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If

        ' When both boxes hold text the grid wins, because it is applied second and clears
        ' AttributeFile. Example: a file box of D:\a\lc.tif and a grid box of D:\grids\lc leave
        ' AttributePath as D:\grids\lc and AttributeFile empty.
        If txtAttributeDataFile.Text.Trim > "" Then
            cf_frmMain.AttributePath = txtAttributeDataFile.Text
            cf_frmMain.AttributeFile = txtAttributeDataFile.Text

        End If
        If txtAttributeData.Text.Trim > "" Then
            cf_frmMain.AttributePath = txtAttributeData.Text
            cf_frmMain.AttributeFile = ""
        End If
        If Len(Trim(cf_frmMain.AttributePath)) = 0 Then
            MsgBox("FRMAL015:  Both Raster Attribute Data ESRI GRID and Raster Attribute Data File cannot be blank.")
            Exit Sub
        End If
        ' AttributeFile, set just above, picks which input's handler runs. With blnAllowIgnore
        ' off, a failing handler only shows its message, and the run stops.
        If cf_frmMain.AttributeFile <> "Unknown" And cf_frmMain.AttributeFile <> "" Then
            blnExitSub = False
            blnAllowIgnore = False
            txtAttributeDataFile_Validating(txtAttributeDataFile, ecancel)
            If blnExitSub = True Then
                blnAllowIgnore = True
                blnExitSub = False
                Exit Sub
            End If
        Else
            blnExitSub = False
            blnAllowIgnore = False
            txtAttributeData_Validating(txtAttributeData, ecancel)
            If blnExitSub = True Then
                blnAllowIgnore = True
                blnExitSub = False
                Exit Sub
            End If
        End If

        blnExitSub = False
        blnAllowIgnore = False
        cbAttributeValueToAllocate_Validating(cbAttributeValueToAllocate, ecancel)
        If blnExitSub = True Then
            blnAllowIgnore = True
            blnExitSub = False
            Exit Sub
        End If
        ' Prompts are turned back on here. The output file check later in the run switches them
        ' off again for its own call.
        blnAllowIgnore = True




        ' DebugMode is normalised so that the Cleanup test against "N" ignores case and
        ' surrounding spaces.
        cf_frmMain.DebugMode = cf_frmMain.DebugMode.ToUpper.Trim
        ' The session id becomes both a folder name and a file prefix. The format pattern yields a
        ' string of 16 digits.
        cf_frmMain.SessionID = Format(Now, "yyyyMMddhhmmssff")
        ' This count includes the categorical grid's new-entry row, so more than 51 rows means more
        ' than 50 values. The check runs for both raster types.
        If dgvCategoricalAtt.Rows.Count > 51 Then
            MsgBox("FRMAL027:  There is a maximum of 50 categorical values. You currently have " & dgvCategoricalAtt.Rows.Count - 1 & ". You must delete " & dgvCategoricalAtt.Rows.Count - 51 & " value(s).")
            Exit Sub
        Else
            j = 0
            strValueList = ""
            strFieldNameList = ""
            strOutputTypeList = ""
            strTempOutputTypeList = ""
            errorMsg = ""
            ncode = 0
            strAllocationTempFile = ""
            strTempWorkArea = ""

            objCAAT = New CA3TCAAT.clsCA3TCAAT

            ' Continuous input takes one field name from row 0 and its ticked statistics as
            ' letters. Example: Avg and Sum ticked give "VS". An empty name cell is Nothing and
            ' stops the run through Cleanup.
            If cf_frmMain.GridTypeNchecked = True Then
                strFieldNameList = dgvContinuousAtt.Rows(0).Cells("nFieldName").Value
                If strFieldNameList Is Nothing Then
                    MsgBox("FRMAL028:  The Output Field Name in the Attribute Setup must not be blank.")
                    GoTo Cleanup
                End If
                strOutputTypeList = ""
                ' IIf converts the cell value to Boolean. A checkbox cell that was never touched
                ' holds Nothing, which converts to False and adds no letter.
                strOutputTypeList = IIf(dgvContinuousAtt.Rows(0).Cells("nAvg").Value, "V", "")
                strOutputTypeList = strOutputTypeList & IIf(dgvContinuousAtt.Rows(0).Cells("nMax").Value, "X", "")
                strOutputTypeList = strOutputTypeList & IIf(dgvContinuousAtt.Rows(0).Cells("nMin").Value, "N", "")
                strOutputTypeList = strOutputTypeList & IIf(dgvContinuousAtt.Rows(0).Cells("nSum").Value, "S", "")
                If strOutputTypeList.Length = 0 Then
                    MsgBox("FRMAL029:  You must select at least one Output Field Type for each attribute Value.")
                    GoTo Cleanup
                End If
            Else
                strValueList = ""
                strFieldNameList = ""
                ' Rows.Count includes the new-entry row, so fewer than two rows means no value was
                ' entered.
                If dgvCategoricalAtt.Rows.Count < 2 Then
                    MsgBox("FRMAL030:  You must specify at least one Category Value in attribute setup.")
                    GoTo Cleanup
                Else
                    ' The loop stops one row short of the end to skip the new-entry row. Example:
                    ' three values give a Rows.Count of 4, so j runs from 0 to 2.
                    For j = 0 To dgvCategoricalAtt.Rows.Count - 2
                        ' Trim turns an empty cell's Nothing into an empty string, so unset cells
                        ' are caught here. These exits return directly because no temporary folder
                        ' exists yet.
                        If Trim(dgvCategoricalAtt.Rows(j).Cells("cValue").Value).Length = 0 Or Trim(dgvCategoricalAtt.Rows(j).Cells("cFieldName").Value).Length = 0 Then
                            MsgBox("FRMAL031:  One or more Value or Output Field Name entries are blank. Add Values and/or Output Field Names or delete unused rows.")
                            Exit Sub
                        End If
                        If strValueList = "" Then
                            strValueList = dgvCategoricalAtt.Rows(j).Cells("cValue").Value
                        Else
                            strValueList = strValueList & "," & dgvCategoricalAtt.Rows(j).Cells("cValue").Value
                        End If
                        If strFieldNameList = "" Then
                            strFieldNameList = dgvCategoricalAtt.Rows(j).Cells("cFieldName").Value
                        Else
                            strFieldNameList = strFieldNameList & "," & dgvCategoricalAtt.Rows(j).Cells("cFieldName").Value
                        End If
                        ' Output types are built per row and joined with commas in row order, so
                        ' they line up with the value list. Example: rows ticked Area+Percent,
                        ' Area only and Percent only give "AP,A,P".
                        strTempOutputTypeList = ""
                        strTempOutputTypeList = strTempOutputTypeList & IIf(dgvCategoricalAtt.Rows(j).Cells("cArea").Value, "A", "")
                        strTempOutputTypeList = strTempOutputTypeList & IIf(dgvCategoricalAtt.Rows(j).Cells("cPercent").Value, "P", "")
                        If strTempOutputTypeList.Length = 0 Then
                            MsgBox("FRMAL032:  You must select at least one Output Field Type for each value.")
                            Exit Sub
                        ElseIf strOutputTypeList = "" Then
                            strOutputTypeList = strTempOutputTypeList
                        Else
                            strOutputTypeList = strOutputTypeList & "," & strTempOutputTypeList
                        End If

                    Next
                End If
            End If

            ' The lists are stored on the main form so the next Load can rebuild the grids from
            ' them.
            cf_frmMain.OutputTypeList = strOutputTypeList
            cf_frmMain.ValueList = strValueList
            cf_frmMain.FieldNameList = strFieldNameList
            blnExitSub = False
            blnAllowIgnore = False
            ' The output file is checked only after the lists are built, so setup errors are
            ' reported before file errors.
            txtAllocationFile_Validating(txtAllocationFile, ecancel)
            If blnExitSub = True Then
                blnAllowIgnore = True
                blnExitSub = False
                Exit Sub
            End If
            blnAllowIgnore = True

            ' Temporary result path inside the session folder. Example: work path C:\tmp and
            ' session S give C:\tmp\S\S_alloc.txt. It is copied to the user's file only after a
            ' successful run.
            strAllocationTempFile = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID & "\" & cf_frmMain.SessionID & "_alloc.txt"

            ' A non-empty result means the raster failed the extension or info-folder test. The
            ' run then returns before any folder is created.
            errorMsg = ValidRasterAttributes(cf_frmMain.AttributePath)
            If errorMsg > "" Then
                Exit Sub
            Else
                lblProcessing.Text = "Processing Raster Attributes, Please Wait..."
                lblProcessing.Visible = True
                Me.Refresh()

                objCAAT.IAttribute = cf_frmMain.AttributePath

                ' Creates the session folder that Cleanup later deletes. strTempWorkArea names an
                ' AttributeGrid subfolder of it, which Cleanup removes first if it exists.
                My.Computer.FileSystem.CreateDirectory(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID)
                strTempWorkArea = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID & "\AttributeGrid"

                My.Computer.FileSystem.CreateDirectory(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID)
                objCAAT.IAttribute = cf_frmMain.AttributePath
                ' Overwrite consent is asked before the run. Cancelling jumps to Cleanup, which
                ' removes the just-created session folder when DebugMode is N.
                If My.Computer.FileSystem.FileExists(cf_frmMain.AllocationFile) = True Then
                    Dim intOverwriteResponse As Integer = MessageBox.Show("FRMAL024:  The Allocation Output Text File (" & cf_frmMain.AllocationFile & ") already exists. Do you want to overwrite it?", "Confirm Overwrite", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

                    If intOverwriteResponse = Windows.Forms.DialogResult.Cancel Then
                        intOverwriteResponse = Nothing
                        GoTo Cleanup
                    End If
                    intOverwriteResponse = Nothing
                End If


                ' The form is briefly enabled so the label repaint shows, then disabled for the
                ' whole run; Cleanup enables it again.
                Me.Cursor = Cursors.WaitCursor
                Me.Enabled = True
                lblProcessing.Text = "Running Allocation, Please Wait..."
                lblProcessing.Visible = True
                Me.Refresh()

                Me.Enabled = False

                ' Every setting the run needs is copied from the main form. The work path given to
                ' the object is the session folder, not the base work path, and OAllocation is the
                ' temporary file rather than the user's output file.
                objCAAT.SessionID = cf_frmMain.SessionID
                objCAAT.TempWorkAreaPath = cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID
                objCAAT.NHDPlusCatchmentPath = cf_frmMain.NHDPlusCatchmentPath
                objCAAT.NHDPlusAttributePath = cf_frmMain.NHDPlusAttributePath
                objCAAT.NHDPlusGlobalDataPath = cf_frmMain.NHDPlusGlobalDataPath
                objCAAT.AttributeToBeAllocated = cf_frmMain.AttributeToBeAllocated
                objCAAT.OAllocation = strAllocationTempFile
                ' The continuous radio button maps to "N"; anything else is sent as "C".
                objCAAT.IGridType = IIf(rbGridTypeN.Checked, "N", "C")
                objCAAT.ValueList = strValueList
                objCAAT.FieldNameList = strFieldNameList
                objCAAT.OutputTypeList = strOutputTypeList
                objCAAT.DebugMode = cf_frmMain.DebugMode
                objCAAT.VPUId = cf_frmMain.VPUId
                objCAAT.UseSuperCatchments = cf_frmMain.UseSuperCatchments

                ' The form releases its own license and geoprocessor before the run starts.
                ' MarshalObject resets GP to Nothing, so a later field lookup creates a new one,
                ' while pAO is not initialized again on this form.
                If Not pAO Is Nothing Then
                    pAO.CheckInExtension(esriLicenseExtensionCode.esriLicenseExtensionCodeSpatialAnalyst)
                    pAO.Shutdown()
                End If

                If Not GP Is Nothing Then
                    MarshalObject(GP)
                End If
                ' The return code drives the branch below. Zero counts as success only if the
                ' temporary file exists; 1 and any other code are reported as failures along with
                ' the object's message.
                ncode = objCAAT.ca3tcaat

                ' A message from the run is logged at once, ahead of the outcome line, and kept in
                ' errorMsg for the failure texts.
                If objCAAT.Message.Trim.Length > 0 Then
                    Using logfile As StreamWriter = File.AppendText(cf_frmMain.ApplicationPath & "\" & "Active.Log")
                        cf_frmMain.LogEvent(objCAAT.Message, logfile, True)
                        logfile.Close()
                    End Using
                    errorMsg = objCAAT.Message
                End If

                ' A zero code without the temporary file still counts as a failure and is reported
                ' as FRMAL050.
                If ncode = 0 And My.Computer.FileSystem.FileExists(strAllocationTempFile) = False Then
                    Me.Cursor = Cursors.Arrow

                    errorMsg = "FRMAL050:  Temporary Allocation output file not found."
                    MsgBox("FRMAL050:   CA3T allocation failed.  Temporary Allocation output text file not found. ", MsgBoxStyle.SystemModal)
                ElseIf ncode = 0 Then

                    Me.Cursor = Cursors.WaitCursor
                    Me.Enabled = True
                    lblProcessing.Text = ""
                    lblProcessing.Visible = True
                    Me.Enabled = False
                    Me.Refresh()
                    ' The temporary result is copied over the chosen output file with overwrite
                    ' on. The user was already asked about overwriting before the run started.
                    ' A copy that fails is reported and logged like the other failures.
                    Try
                        My.Computer.FileSystem.CopyFile(strAllocationTempFile, cf_frmMain.AllocationFile, True)
                        errorMsg = "CA3T Allocation has completed successfully!"
                    Catch ex As Exception
                        Me.Cursor = Cursors.Arrow
                        errorMsg = "FRMAL051:  CA3T allocation failed. " & ex.Message
                    End Try
                    MsgBox(errorMsg, MsgBoxStyle.SystemModal)
                ElseIf ncode = 1 Then
                    Me.Cursor = Cursors.Arrow

                    ' The run's own message is placed between line breaks inside the failure text
                    ' so it stands on its own line.
                    errorMsg = "CA3T Allocation failed with a return code of 1 and the following message: " & vbCr & vbLf & errorMsg & vbCr & vbLf & " Email technical support at techsupport@helpdesk.example if you have problems or questions."
                    MsgBox(errorMsg, MsgBoxStyle.SystemModal)
                Else
                    Me.Cursor = Cursors.Arrow

                    MsgBox("CA3T Allocation failed with a return code of " & ncode & " and the following message: " & vbCr & vbLf & errorMsg & vbCr & vbLf & " Email technical support at techsupport@helpdesk.example if you have problems or questions.", MsgBoxStyle.SystemModal)
                End If
                ' The elapsed time is appended to whatever message the branch left, and that line
                ' is logged for every outcome that reached the run.
                Dim tsTimeSpan As TimeSpan
                tsTimeSpan = Now.Subtract(StartTime)
                errorMsg = errorMsg & " Elapsed Time: " & tsTimeSpan.ToString
                Using logfile As StreamWriter = File.AppendText(cf_frmMain.ApplicationPath & "\" & "Active.Log")
                    cf_frmMain.LogEvent(errorMsg, logfile, True)
                    logfile.Close()
                End Using

            End If

        End If

' Early failures in the setup branches, and a cancelled overwrite, jump here with GoTo so temporary
' folders are removed. The per-session folder and its contents are deleted only when DebugMode is
' "N"; otherwise they stay for inspection.
Cleanup:
        If cf_frmMain.DebugMode = "N" Then
            ' After an early jump, strTempWorkArea and strAllocationTempFile may still be empty,
            ' and the existence tests below then skip them. The session folder test removes
            ' everything else.
            If My.Computer.FileSystem.DirectoryExists(strTempWorkArea) = True Then

                My.Computer.FileSystem.DeleteDirectory(strTempWorkArea, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            If My.Computer.FileSystem.FileExists(strAllocationTempFile) = True Then

                My.Computer.FileSystem.DeleteFile(strAllocationTempFile)
            End If
            If System.IO.Directory.Exists(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID) Then
                My.Computer.FileSystem.DeleteDirectory(cf_frmMain.TempWorkAreaPath & "\" & cf_frmMain.SessionID, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End If
        lblProcessing.Text = ""
        lblProcessing.Visible = False
        Me.Cursor = Cursors.Arrow
        objCAAT = Nothing
        j = Nothing
        strValueList = Nothing
        strFieldNameList = Nothing
        strOutputTypeList = Nothing
        strTempOutputTypeList = Nothing
        errorMsg = Nothing
        ncode = Nothing
        strAllocationTempFile = Nothing
        strTempWorkArea = Nothing
        ' Re-enables the form that was disabled during the run, on every path that reaches
        ' Cleanup.
        Me.Enabled = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns an empty string when the raster passes and a FRMAL034 message otherwise. Any path
    ''' containing a dot is treated as a file and must end in one of the listed extensions, ignoring
    ''' case. Any other path is treated as a grid folder whose parent must contain an info folder.
    ''' </summary>
    Private Function ValidRasterAttributes(ByVal strRaster As String) As String

        Dim strNewExtension As String
        Dim strValidExtensions As String = "|.BMP|.JPG|.PNG|.IMG|.GIF|.TIF||"
        Dim blnIncorrect As Boolean = False
        Dim strWorkspace As String = ""
        Dim strInfoPath As String = ""
        Try
            ValidRasterAttributes = ""

            If strRaster.Contains(".") Then
                ' The extension is everything from the last dot onward. Example: D:\data\lc.tif
                ' gives ".tif", which upper-cases to ".TIF" and is found as "|.TIF|" in the list.
                strNewExtension = Mid(cf_frmMain.AttributePath, InStrRev(cf_frmMain.AttributePath, "."))
                If Not strValidExtensions.Contains("|" & strNewExtension.ToUpper.Trim & "|") Then
                    blnIncorrect = True
                End If
            Else
                strWorkspace = Mid(cf_frmMain.AttributePath, InStrRev(cf_frmMain.AttributePath, System.IO.Path.DirectorySeparatorChar))
                ' The parent folder keeps its trailing separator. Example: for D:\grids\lcgrid,
                ' InStrRev finds the last separator at position 9, so the prefix is "D:\grids\"
                ' and the folder tested is D:\grids\info.
                strInfoPath = Mid(cf_frmMain.AttributePath, 1, InStrRev(cf_frmMain.AttributePath, System.IO.Path.DirectorySeparatorChar)) & "info"
                If Not My.Computer.FileSystem.DirectoryExists(strInfoPath) Then
                    blnIncorrect = True
                End If
            End If

            If blnIncorrect = True Then

                ValidRasterAttributes = "FRMAL034:  Attribute Raster (" & strRaster & ") does not exist is or is not a valid raster."

            End If

        Catch ex As Exception

        End Try
    End Function

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Turning validation off before Close stops the Validating handlers from running, and from
        ' holding focus, while the form closes.
        blnValidateFile = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' Undoes what Load did to the main form: re-enables its three labels and clears the session
    ''' id. It also releases this form's license and geoprocessor if they are still held.
    ''' </summary>
    Private Sub frmAllocate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        cf_frmMain.lblAllocate.Enabled = True
        cf_frmMain.lblAppend.Enabled = True
        cf_frmMain.lblAccumulate.Enabled = True
        cf_frmMain.SessionID = ""
        If Not pAO Is Nothing Then
            pAO.CheckInExtension(esriLicenseExtensionCode.esriLicenseExtensionCodeSpatialAnalyst)
            pAO.Shutdown()
        End If

        If Not GP Is Nothing Then
            MarshalObject(GP)
        End If
    End Sub

    ''' <summary>
    ''' Reuses the allocation save dialog to pick the attribute data file. An accepted name becomes
    ''' AttributePath and empties the grid box, but AttributeFile is set only later, by the file
    ''' box's Validating handler or by btnAllocate.
    ''' </summary>
    Private Sub btnAttributeDataFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttributeDataFileBrowse.Click
        If Not cf_frmMain.AttributePath = "" Then
            sfdlgAllocationFile.InitialDirectory = System.IO.Path.GetDirectoryName(cf_frmMain.AttributePath)
            sfdlgAllocationFile.FileName = System.IO.Path.GetFileName(cf_frmMain.AttributePath)
        Else
            sfdlgAllocationFile.InitialDirectory = Application.StartupPath
        End If
        sfdlgAllocationFile.Filter = "All Files|*.*"
        sfdlgAllocationFile.Title = "Please specify an Attribute File in which to save the output"
        If sfdlgAllocationFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtAttributeDataFile.Text = sfdlgAllocationFile.FileName
            If InStr(txtAttributeDataFile.Text, " ") > 0 Then
                MsgBox("The path\filename of your Attribute File contains at least one space. Please rename it so there are no spaces.")
                Exit Sub
            Else
                cf_frmMain.AttributePath = sfdlgAllocationFile.FileName
                txtAttributeData.Text = ""
                lblAttributeValueToAllocate.Enabled = True
                cbAttributeValueToAllocate.Enabled = True
                cbAttributeValueToAllocate.Text = "VALUE"
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter accepts an existing file path without spaces as AttributePath and empties the grid
    ''' box. An empty box is ignored and the key is not marked handled.
    ''' </summary>
    Private Sub txtAttributeDataFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAttributeDataFile.KeyPress

        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Then
            If txtAttributeDataFile.Text > "" Then

                If Not (My.Computer.FileSystem.FileExists(txtAttributeDataFile.Text)) Then
                    MsgBox("FRMAL013: The Raster Attribute Data File (" & txtAttributeDataFile.Text & ") does not exist.")
                    Exit Sub
                ElseIf InStr(txtAttributeDataFile.Text, " ") > 0 Then
                    MsgBox("FRMAL014: The path\filename of your Raster Attribute Data File contains at least one space. Please rename it so there are no spaces.")
                    Exit Sub
                Else
                    cf_frmMain.AttributePath = txtAttributeDataFile.Text
                    txtAttributeData.Text = ""
                End If
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the grid-box handler for the file input. An empty box is skipped, and the existence
    ''' and space checks run with the later failure winning. Success stores the file as both
    ''' AttributePath and AttributeFile. If the grid box held text it is emptied and the field reset
    ''' to VALUE, and an empty field also becomes VALUE.
    ''' </summary>
    Private Sub txtAttributeDataFile_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAttributeDataFile.Validating

        Dim errortext As String

        If blnValidateFile = True Then
            errortext = ""
            If Not txtAttributeDataFile.Text = "" Then

                If txtAttributeDataFile.Text.Trim.Length > 0 And Not My.Computer.FileSystem.FileExists(txtAttributeDataFile.Text) Then
                    errortext = "FRMAL013: The Raster Attribute Data File (" & txtAttributeDataFile.Text & ") does not exist."

                End If
                If InStr(txtAttributeDataFile.Text, " ") > 0 Then
                    errortext = "FRMAL014: The path\filename of your Raster Attribute Data File contains at least one space. Please rename it so there are no spaces."
                End If
                blnAttributeGrid = False

                If errortext = "" Then
                    cf_frmMain.AttributePath = txtAttributeDataFile.Text

                    cf_frmMain.AttributeFile = txtAttributeDataFile.Text
                    If txtAttributeData.Text > "" Then
                        cbAttributeValueToAllocate.Text = "VALUE"
                        txtAttributeData.Text = ""
                    End If
                    If cbAttributeValueToAllocate.Text = "" Then
                        cbAttributeValueToAllocate.Text = "VALUE"
                    End If

                Else

                    blnExitSub = True
                    If blnAllowIgnore = True Then
                        e.Cancel = True
                        txtAttributeDataFile.Select(0, txtAttributeDataFile.Text.Length)
                        ErrorProvider1.SetError(txtAttributeDataFile, errortext)
                        Dim intResponse As Integer = MessageBox.Show(errortext & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                        If intResponse = vbYes Then
                            intResponse = Nothing
                            ErrorProvider1.Clear()
                            e.Cancel = False
                        End If
                        intResponse = Nothing
                    Else
                        MsgBox(errortext)
                    End If
                End If
                errortext = Nothing
            End If

        End If
    End Sub

    Private Sub txtAttributeDataFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAttributeDataFile.Validated
        ErrorProvider1.SetError(txtAttributeDataFile, "")
    End Sub

    ''' <summary>
    ''' Clears both setup grids and adds back the single continuous row that Load and btnAllocate
    ''' read as row 0.
    ''' </summary>
    Private Sub btnClearAttributeSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAttributeSetup.Click
        dgvCategoricalAtt.Rows.Clear()
        dgvContinuousAtt.Rows.Clear()
        dgvContinuousAtt.Rows.Add()
    End Sub

    Private Sub cbVPUId_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVPUId.Click
    End Sub

    ''' <summary>
    ''' Re-evaluates supercatchment use whenever a list item is picked, so the global data path
    ''' controls follow the VPU immediately. The VPU itself is stored only in cbVPUId_Validated.
    ''' </summary>
    Private Sub cbVPUId_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVPUId.SelectedValueChanged

        Dim arrSuperCatchVPU() As String
        arrSuperCatchVPU = Split(cf_frmMain.SuperCatch, ",")
        If Array.IndexOf(arrSuperCatchVPU, cbVPUId.Text.Trim.ToUpper) > -1 Then
            cf_frmMain.UseSuperCatchments = True
            txtGlobalDataPath.Enabled = True
            lblNHDPlusGlobalDataPath.Enabled = True
            btnGlobalDataPathBrowse.Enabled = True

        Else
            cf_frmMain.UseSuperCatchments = False
            txtGlobalDataPath.Enabled = False
            lblNHDPlusGlobalDataPath.Enabled = False
            btnGlobalDataPathBrowse.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Commits the typed or chosen VPU to the main form, whether or not it is in the valid list,
    ''' and refreshes the supercatchment state.
    ''' </summary>
    Private Sub cbVPUId_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbVPUId.Validated
        cf_frmMain.VPUId = cbVPUId.Text
        Dim arrSuperCatchVPU() As String
        arrSuperCatchVPU = Split(cf_frmMain.SuperCatch, ",")
        If Array.IndexOf(arrSuperCatchVPU, cbVPUId.Text.Trim.ToUpper) > -1 Then

            cf_frmMain.UseSuperCatchments = True
            txtGlobalDataPath.Enabled = True
            lblNHDPlusGlobalDataPath.Enabled = True
            btnGlobalDataPathBrowse.Enabled = True
        Else
            cf_frmMain.UseSuperCatchments = False
            txtGlobalDataPath.Enabled = False
            lblNHDPlusGlobalDataPath.Enabled = False
            btnGlobalDataPathBrowse.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' The text is upper-cased and compared with the list items exactly, with no trimming. A VPU
    ''' not in the list sets blnExitSub but does not cancel the focus change, so only btnAllocate
    ''' stops on it.
    ''' </summary>
    Private Sub cbVPUId_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbVPUId.Validating
        If cbVPUId.Items.Contains(cbVPUId.Text.ToUpper) = False Then
            MsgBox("FRMAL018:  VPUId must be a valid VPUId contained in the CA3TV2.ini VALIDVPUs comma delimited list. The current list is (" & cf_frmMain.ValidVPUs & ").")
            blnExitSub = True
        End If
        Dim arrSuperCatchVPU() As String
        arrSuperCatchVPU = Split(cf_frmMain.SuperCatch, ",")
        If Array.IndexOf(arrSuperCatchVPU, cbVPUId.Text.Trim.ToUpper) > -1 Then

            cf_frmMain.UseSuperCatchments = True
            txtGlobalDataPath.Enabled = True
            lblNHDPlusGlobalDataPath.Enabled = True
            btnGlobalDataPathBrowse.Enabled = True
        Else
            cf_frmMain.UseSuperCatchments = False
            txtGlobalDataPath.Enabled = False
            lblNHDPlusGlobalDataPath.Enabled = False
            btnGlobalDataPathBrowse.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Builds the field list lazily on click. The same path feeds both opens: its parent folder
    ''' becomes the raster workspace and its last part the dataset name. Example: D:\grids\lcgrid
    ''' opens workspace D:\grids and dataset lcgrid, and D:\data\lc.tif opens D:\data and lc.tif.
    ''' </summary>
    Private Sub cbAttributeValueToAllocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAttributeValueToAllocate.Click
        Dim errorMsg As String = ""

        If strLastAttributePath.Trim.ToUpper <> cf_frmMain.AttributePath.Trim.ToUpper Or cbAttributeValueToAllocate.Items.Count = 0 Then


            lblAttributeFieldListMessage.Text = "Obtaining field list..."
            lblAttributeFieldListMessage.Visible = True
            Me.Update()

            Dim strInputExtTest As String
            strInputExtTest = cf_frmMain.AttributePath
            If GP Is Nothing Then
                GP = New ESRI.ArcGIS.Geoprocessing.GeoProcessor
                GP.ClearMessages()
            End If
            ' Exists is checked first, then the extension or info-folder test. Either failure
            ' shows FRMAL034, clears the form caption and leaves strLastAttributePath unchanged,
            ' so the next click tries again.
            If GP.Exists(strInputExtTest, "") = False Then
                MsgBox("FRMAL034:  Attribute Raster (" & strInputExtTest & ") does not exist is or is not a valid raster.")
                Me.Text = ""
                Exit Sub
            Else
                errorMsg = ValidRasterAttributes(strInputExtTest)
                If errorMsg > "" Then

                    MsgBox("FRMAL034:  Attribute Raster (" & strInputExtTest & ") does not exist is or is not a valid raster.")
                    Me.Text = ""
                    Exit Sub

                Else
                    Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
                    Dim pRasterWs As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace
                    Dim pWs As ESRI.ArcGIS.Geodatabase.IWorkspace
                    Dim pWsf As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = Nothing
                    Dim pRasDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset = Nothing
                    Dim Raster As ESRI.ArcGIS.DataSourcesRaster.IRaster2
                    pWs = Nothing
                    pRasterWs = Nothing
                    pRasDataset = Nothing

                    'Open Raster Workspace
                    pWsf = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
                    pWs = pWsf.OpenFromFile(System.IO.Path.GetDirectoryName(strInputExtTest), 0)
                    pRasterWs = pWs

                    'Open RasterDataset (Note: dataset name includes the file extension -> .img)
                    pRasDataset = pRasterWs.OpenRasterDataset(System.IO.Path.GetFileName(strInputExtTest))
                    'Get the Raster
                    Raster = pRasDataset.CreateDefaultRaster
                    ' The attribute table may be Nothing. Only numeric fields (double, integer,
                    ' single and small integer) are offered, and a raster without a table offers
                    ' only VALUE.
                    pTable = Raster.AttributeTable

                    cbAttributeValueToAllocate.Items.Clear()
                    If Not pTable Is Nothing Then
                        For i = 0 To pTable.Fields.FieldCount - 1
                            If pTable.Fields.Field(i).Type = esriFieldType.esriFieldTypeDouble Or pTable.Fields.Field(i).Type = esriFieldType.esriFieldTypeInteger _
                               Or pTable.Fields.Field(i).Type = esriFieldType.esriFieldTypeSingle Or pTable.Fields.Field(i).Type = esriFieldType.esriFieldTypeSmallInteger Then
                                cbAttributeValueToAllocate.Items.Add(pTable.Fields.Field(i).Name)

                            End If
                        Next
                    Else
                        cbAttributeValueToAllocate.Items.Add("VALUE")
                    End If
                    ' Each COM object is released and its variable cleared through MarshalObject.
                    ' A table that is Nothing is skipped there.
                    MarshalObject(pWsf)
                    MarshalObject(pWs)
                    MarshalObject(pRasterWs)
                    MarshalObject(pRasDataset)
                    MarshalObject(Raster)
                    MarshalObject(pTable)
                End If
            End If

            ' Recorded only after a lookup got past both raster checks, so the list is not rebuilt
            ' until the path changes.
            strLastAttributePath = cf_frmMain.AttributePath
            lblAttributeFieldListMessage.Visible = False
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' Releases the runtime wrapper when the object is a COM object and, for any object that is not
    ''' Nothing, clears the caller's variable through ByRef. A field such as GP therefore reads
    ''' Nothing afterward and is rebuilt on next use.
    ''' </summary>
    Public Sub MarshalObject(ByRef obj As Object)
        If Not obj Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(obj) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            End If
            obj = Nothing
        End If
    End Sub

    Private Sub cbAttributeValueToAllocate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAttributeValueToAllocate.Validated
        ErrorProvider1.SetError(cbAttributeValueToAllocate, "")
    End Sub
    ''' <summary>
    ''' Reopens the raster on each validation instead of using the cached list. With a table,
    ''' FindField must find the name, since it returns -1 for a missing field; without a table the
    ''' only accepted name is VALUE, compared trimmed and case-insensitively. The chosen name is
    ''' stored on the main form only when every check passes, and a failure follows the shared
    ''' ignore-or-message path.
    ''' </summary>
    Private Sub cbAttributeValueToAllocate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbAttributeValueToAllocate.Validating

        Dim errorMsg As String = ""
        Dim strErrorText As String

        If blnValidateFile = True Then
            strErrorText = ""
            lblAttributeFieldListMessage.Text = "Validating Attribute Field Name..."
            lblAttributeFieldListMessage.Visible = True
            Me.Update()

            Dim strInputExtTest As String
            strInputExtTest = cf_frmMain.AttributePath
            If GP Is Nothing Then
                GP = New ESRI.ArcGIS.Geoprocessing.GeoProcessor
                GP.ClearMessages()

            End If
            If GP.Exists(strInputExtTest, "") = False Then
                strErrorText = "FRMAL034:  Attribute Raster (" & strInputExtTest & ") does not exist is or is not a valid raster."
            Else
                errorMsg = ValidRasterAttributes(strInputExtTest)
                If errorMsg > "" Then
                    strErrorText = errorMsg
                    Me.Text = ""
                Else


                    'Set the Feature Workspace, Open raster dataset using the RasterWorkspace
                    Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
                    Dim pRasterWs As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace
                    Dim pWs As ESRI.ArcGIS.Geodatabase.IWorkspace
                    Dim pWsf As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
                    Dim pRasDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
                    Dim Raster As ESRI.ArcGIS.DataSourcesRaster.IRaster2
                    pWsf = Nothing
                    pWs = Nothing
                    pRasterWs = Nothing
                    pRasDataset = Nothing
                    'Open Raster Workspace
                    pWsf = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
                    pWs = pWsf.OpenFromFile(System.IO.Path.GetDirectoryName(strInputExtTest), 0)
                    pRasterWs = pWs
                    'Open RasterDataset (Note: dataset name includes the file extension -> .img)
                    pRasDataset = pRasterWs.OpenRasterDataset(System.IO.Path.GetFileName(strInputExtTest))
                    'Get the Raster
                    Raster = pRasDataset.CreateDefaultRaster
                    'Get the Raster Attribute Table
                    pTable = Raster.AttributeTable
                    If Not pTable Is Nothing Then
                        If pTable.FindField(cbAttributeValueToAllocate.Text) = -1 Then
                            strErrorText = "FRMAL035:  Attribute Raster (" & strInputExtTest & ") does not contain a field named (" & cbAttributeValueToAllocate.Text & ")"
                        End If
                    Else
                        If Not cbAttributeValueToAllocate.Text.Trim.ToUpper = "VALUE" Then
                            strErrorText = "FRMAL036:  Attribute Raster (" & strInputExtTest & ") does not have an attribute table, so the Attribute Value To Allocate must be " & Chr(34) & "VALUE" & Chr(34)
                        End If
                    End If

                    MarshalObject(pWsf)
                    MarshalObject(pWs)
                    MarshalObject(pRasterWs)
                    MarshalObject(pRasDataset)
                    MarshalObject(Raster)
                    MarshalObject(pTable)


                End If
            End If

            lblAttributeFieldListMessage.Visible = False
            Me.Update()
            ' Stores the chosen field only after all raster checks pass; btnAllocate later copies
            ' it into the allocation object.
            If strErrorText = "" Then

                cf_frmMain.AttributeToBeAllocated = cbAttributeValueToAllocate.Text


            Else

                blnExitSub = True
                If blnAllowIgnore = True Then
                    e.Cancel = True
                    cbAttributeValueToAllocate.Select(0, cbAttributeValueToAllocate.Text.Length)
                    ErrorProvider1.SetError(cbAttributeValueToAllocate, strErrorText)
                    Dim intResponse As Integer = MessageBox.Show(strErrorText & Chr(13) + Chr(10) & "Do you want to ignore this error?", "Ignore Error?", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If intResponse = vbYes Then
                        intResponse = Nothing
                        ErrorProvider1.Clear()
                        e.Cancel = False
                    End If
                    intResponse = Nothing
                Else
                    MsgBox(strErrorText)
                End If
            End If
            strErrorText = Nothing

        End If
    End Sub
End Class
