Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDBExportNew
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSelectOutputDirectory = New System.Windows.Forms.Button()
        Me.tbOutputDirectory = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnLoadExportSettings = New System.Windows.Forms.Button()
        Me.lblCommonOutputDirectory = New System.Windows.Forms.Label()
        Me.btnSaveExportSettings = New System.Windows.Forms.Button()
        Me.tbSettingsfile = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.btnListmodeSetsToggle = New System.Windows.Forms.Button()
        Me.clbSets = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.clbExports = New System.Windows.Forms.CheckedListBox()
        Me.tcExportSettings = New System.Windows.Forms.TabControl()
        Me.tabSummaryTextFile = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblSummaryTextfileSettings = New System.Windows.Forms.Label()
        Me.tabRawPulseshapes = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.rbPulseshapesUnsmoothed = New System.Windows.Forms.RadioButton()
        Me.rbPulseshapesRaw = New System.Windows.Forms.RadioButton()
        Me.rbPusleshapesSmoothed = New System.Windows.Forms.RadioButton()
        Me.tabListmodeParameters = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnListmodeChannelsToggle = New System.Windows.Forms.Button()
        Me.clbListmodeChannels = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnListmodeToggleOutput = New System.Windows.Forms.Button()
        Me.clbListmodeFormat = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnListmodeParametersToggle = New System.Windows.Forms.Button()
        Me.clbListmodeParameters = New System.Windows.Forms.CheckedListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tabAuxilarySensorLogs = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tabIIFimages = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.rbIIFOutputDirectory = New System.Windows.Forms.RadioButton()
        Me.rbIIFOutputZipfile = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbIIFOutputFormat = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cbIIFBackgroundImage = New System.Windows.Forms.CheckBox()
        Me.cbIIFUncroppedWithScalebar = New System.Windows.Forms.CheckBox()
        Me.cbIIFUncropped = New System.Windows.Forms.CheckBox()
        Me.cbIIFCroppedWithScalebar = New System.Windows.Forms.CheckBox()
        Me.cbIIFCropped = New System.Windows.Forms.CheckBox()
        Me.lblIIFimages = New System.Windows.Forms.Label()
        Me.tabStatisticsPerSet = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.btnStatisticsChannelsToggle = New System.Windows.Forms.Button()
        Me.clbStatisticsChannels = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.btnStatisticsFormatsToggle = New System.Windows.Forms.Button()
        Me.clbStatisticsFormats = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.btnStatisticsParametersToggle = New System.Windows.Forms.Button()
        Me.clbStatisticsParameters = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.clbStatisticsCalculations = New System.Windows.Forms.CheckedListBox()
        Me.btnStatisticsCalculationsToggle = New System.Windows.Forms.Button()
        Me.lblMeanParametersSettings = New System.Windows.Forms.Label()
        Me.tabGenerateOverviewImage = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cbOverviewImageAddParticleId = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.nudOverviewImagePreferredWidth = New System.Windows.Forms.NumericUpDown()
        Me.cbOverviewImageFormat = New System.Windows.Forms.ComboBox()
        Me.cbOverviewImageUsePreferredWidth = New System.Windows.Forms.CheckBox()
        Me.cbOverviewImageAddScalebar = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabGPSData = New System.Windows.Forms.TabPage()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tabCYZdata = New System.Windows.Forms.TabPage()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tabMeansPerSetPerFile = New System.Windows.Forms.TabPage()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblSelectedFiles = New System.Windows.Forms.Label()
        Me.btnRunInteractive = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.tcExportSettings.SuspendLayout()
        Me.tabSummaryTextFile.SuspendLayout()
        Me.tabRawPulseshapes.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.tabListmodeParameters.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tabAuxilarySensorLogs.SuspendLayout()
        Me.tabIIFimages.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tabStatisticsPerSet.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.tabGenerateOverviewImage.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.nudOverviewImagePreferredWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabGPSData.SuspendLayout()
        Me.tabCYZdata.SuspendLayout()
        Me.tabMeansPerSetPerFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnRunInteractive, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(821, 575)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(256, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(110, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(184, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnSelectOutputDirectory)
        Me.GroupBox1.Controls.Add(Me.tbOutputDirectory)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.btnLoadExportSettings)
        Me.GroupBox1.Controls.Add(Me.lblCommonOutputDirectory)
        Me.GroupBox1.Controls.Add(Me.btnSaveExportSettings)
        Me.GroupBox1.Controls.Add(Me.tbSettingsfile)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1054, 108)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General export settings"
        '
        'btnSelectOutputDirectory
        '
        Me.btnSelectOutputDirectory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectOutputDirectory.Location = New System.Drawing.Point(882, 65)
        Me.btnSelectOutputDirectory.Name = "btnSelectOutputDirectory"
        Me.btnSelectOutputDirectory.Size = New System.Drawing.Size(156, 23)
        Me.btnSelectOutputDirectory.TabIndex = 3
        Me.btnSelectOutputDirectory.Text = "Select"
        Me.btnSelectOutputDirectory.UseVisualStyleBackColor = True
        '
        'tbOutputDirectory
        '
        Me.tbOutputDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbOutputDirectory.Location = New System.Drawing.Point(117, 67)
        Me.tbOutputDirectory.Name = "tbOutputDirectory"
        Me.tbOutputDirectory.Size = New System.Drawing.Size(753, 20)
        Me.tbOutputDirectory.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Output directory"
        '
        'btnLoadExportSettings
        '
        Me.btnLoadExportSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadExportSettings.Location = New System.Drawing.Point(882, 29)
        Me.btnLoadExportSettings.Name = "btnLoadExportSettings"
        Me.btnLoadExportSettings.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadExportSettings.TabIndex = 1
        Me.btnLoadExportSettings.Text = "Load"
        Me.btnLoadExportSettings.UseVisualStyleBackColor = True
        '
        'lblCommonOutputDirectory
        '
        Me.lblCommonOutputDirectory.AutoSize = True
        Me.lblCommonOutputDirectory.Location = New System.Drawing.Point(15, 36)
        Me.lblCommonOutputDirectory.Name = "lblCommonOutputDirectory"
        Me.lblCommonOutputDirectory.Size = New System.Drawing.Size(61, 13)
        Me.lblCommonOutputDirectory.TabIndex = 1
        Me.lblCommonOutputDirectory.Text = "Settings file"
        '
        'btnSaveExportSettings
        '
        Me.btnSaveExportSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveExportSettings.Location = New System.Drawing.Point(963, 29)
        Me.btnSaveExportSettings.Name = "btnSaveExportSettings"
        Me.btnSaveExportSettings.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveExportSettings.TabIndex = 2
        Me.btnSaveExportSettings.Text = "Save"
        Me.btnSaveExportSettings.UseVisualStyleBackColor = True
        '
        'tbSettingsfile
        '
        Me.tbSettingsfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbSettingsfile.Location = New System.Drawing.Point(117, 31)
        Me.tbSettingsfile.Name = "tbSettingsfile"
        Me.tbSettingsfile.Size = New System.Drawing.Size(753, 20)
        Me.tbSettingsfile.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.GroupBox9)
        Me.GroupBox2.Controls.Add(Me.GroupBox10)
        Me.GroupBox2.Controls.Add(Me.tcExportSettings)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 137)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox2.Size = New System.Drawing.Size(1054, 432)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Exports"
        '
        'GroupBox9
        '
        Me.GroupBox9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox9.Controls.Add(Me.btnListmodeSetsToggle)
        Me.GroupBox9.Controls.Add(Me.clbSets)
        Me.GroupBox9.Location = New System.Drawing.Point(24, 228)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox9.Size = New System.Drawing.Size(174, 176)
        Me.GroupBox9.TabIndex = 13
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Sets"
        '
        'btnListmodeSetsToggle
        '
        Me.btnListmodeSetsToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnListmodeSetsToggle.Location = New System.Drawing.Point(10, 137)
        Me.btnListmodeSetsToggle.Name = "btnListmodeSetsToggle"
        Me.btnListmodeSetsToggle.Size = New System.Drawing.Size(154, 29)
        Me.btnListmodeSetsToggle.TabIndex = 1
        Me.btnListmodeSetsToggle.Text = "Select All"
        Me.btnListmodeSetsToggle.UseVisualStyleBackColor = True
        '
        'clbSets
        '
        Me.clbSets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.clbSets.BackColor = System.Drawing.SystemColors.Control
        Me.clbSets.CheckOnClick = True
        Me.clbSets.FormattingEnabled = True
        Me.clbSets.Location = New System.Drawing.Point(10, 23)
        Me.clbSets.Name = "clbSets"
        Me.clbSets.Size = New System.Drawing.Size(151, 94)
        Me.clbSets.TabIndex = 0
        Me.clbSets.ThreeDCheckBoxes = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.clbExports)
        Me.GroupBox10.Location = New System.Drawing.Point(24, 27)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox10.Size = New System.Drawing.Size(174, 193)
        Me.GroupBox10.TabIndex = 12
        Me.GroupBox10.TabStop = False
        '
        'clbExports
        '
        Me.clbExports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbExports.FormattingEnabled = True
        Me.clbExports.Location = New System.Drawing.Point(10, 23)
        Me.clbExports.Margin = New System.Windows.Forms.Padding(10)
        Me.clbExports.Name = "clbExports"
        Me.clbExports.Size = New System.Drawing.Size(154, 160)
        Me.clbExports.TabIndex = 0
        Me.clbExports.ThreeDCheckBoxes = True
        '
        'tcExportSettings
        '
        Me.tcExportSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcExportSettings.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tcExportSettings.Controls.Add(Me.tabSummaryTextFile)
        Me.tcExportSettings.Controls.Add(Me.tabRawPulseshapes)
        Me.tcExportSettings.Controls.Add(Me.tabListmodeParameters)
        Me.tcExportSettings.Controls.Add(Me.tabAuxilarySensorLogs)
        Me.tcExportSettings.Controls.Add(Me.tabIIFimages)
        Me.tcExportSettings.Controls.Add(Me.tabStatisticsPerSet)
        Me.tcExportSettings.Controls.Add(Me.tabGenerateOverviewImage)
        Me.tcExportSettings.Controls.Add(Me.tabGPSData)
        Me.tcExportSettings.Controls.Add(Me.tabCYZdata)
        Me.tcExportSettings.Controls.Add(Me.tabMeansPerSetPerFile)
        Me.tcExportSettings.ItemSize = New System.Drawing.Size(50, 15)
        Me.tcExportSettings.Location = New System.Drawing.Point(211, 27)
        Me.tcExportSettings.Name = "tcExportSettings"
        Me.tcExportSettings.SelectedIndex = 0
        Me.tcExportSettings.Size = New System.Drawing.Size(816, 381)
        Me.tcExportSettings.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tcExportSettings.TabIndex = 0
        '
        'tabSummaryTextFile
        '
        Me.tabSummaryTextFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabSummaryTextFile.Controls.Add(Me.Label9)
        Me.tabSummaryTextFile.Controls.Add(Me.lblSummaryTextfileSettings)
        Me.tabSummaryTextFile.Location = New System.Drawing.Point(4, 19)
        Me.tabSummaryTextFile.Name = "tabSummaryTextFile"
        Me.tabSummaryTextFile.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSummaryTextFile.Size = New System.Drawing.Size(808, 358)
        Me.tabSummaryTextFile.TabIndex = 0
        Me.tabSummaryTextFile.Text = "Summarytext"
        Me.tabSummaryTextFile.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(40, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(197, 16)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "This export has no settings "
        '
        'lblSummaryTextfileSettings
        '
        Me.lblSummaryTextfileSettings.AutoSize = True
        Me.lblSummaryTextfileSettings.Location = New System.Drawing.Point(20, 20)
        Me.lblSummaryTextfileSettings.Name = "lblSummaryTextfileSettings"
        Me.lblSummaryTextfileSettings.Size = New System.Drawing.Size(122, 13)
        Me.lblSummaryTextfileSettings.TabIndex = 0
        Me.lblSummaryTextfileSettings.Text = "Summary textfile settings"
        '
        'tabRawPulseshapes
        '
        Me.tabRawPulseshapes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabRawPulseshapes.Controls.Add(Me.Label10)
        Me.tabRawPulseshapes.Controls.Add(Me.GroupBox8)
        Me.tabRawPulseshapes.Location = New System.Drawing.Point(4, 19)
        Me.tabRawPulseshapes.Name = "tabRawPulseshapes"
        Me.tabRawPulseshapes.Padding = New System.Windows.Forms.Padding(3)
        Me.tabRawPulseshapes.Size = New System.Drawing.Size(808, 358)
        Me.tabRawPulseshapes.TabIndex = 1
        Me.tabRawPulseshapes.Text = "Raw pulseshapes"
        Me.tabRawPulseshapes.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(130, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Raw pulseshapes settings"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rbPulseshapesUnsmoothed)
        Me.GroupBox8.Controls.Add(Me.rbPulseshapesRaw)
        Me.GroupBox8.Controls.Add(Me.rbPusleshapesSmoothed)
        Me.GroupBox8.Location = New System.Drawing.Point(23, 48)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(237, 100)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Pulse Shape Processing"
        '
        'rbPulseshapesUnsmoothed
        '
        Me.rbPulseshapesUnsmoothed.AutoSize = True
        Me.rbPulseshapesUnsmoothed.Location = New System.Drawing.Point(17, 44)
        Me.rbPulseshapesUnsmoothed.Name = "rbPulseshapesUnsmoothed"
        Me.rbPulseshapesUnsmoothed.Size = New System.Drawing.Size(70, 17)
        Me.rbPulseshapesUnsmoothed.TabIndex = 2
        Me.rbPulseshapesUnsmoothed.TabStop = True
        Me.rbPulseshapesUnsmoothed.Text = "Unfiltered"
        Me.rbPulseshapesUnsmoothed.UseVisualStyleBackColor = True
        '
        'rbPulseshapesRaw
        '
        Me.rbPulseshapesRaw.AutoSize = True
        Me.rbPulseshapesRaw.Location = New System.Drawing.Point(17, 67)
        Me.rbPulseshapesRaw.Name = "rbPulseshapesRaw"
        Me.rbPulseshapesRaw.Size = New System.Drawing.Size(165, 17)
        Me.rbPulseshapesRaw.TabIndex = 1
        Me.rbPulseshapesRaw.TabStop = True
        Me.rbPulseshapesRaw.Text = "Raw byte values (debug only)"
        Me.rbPulseshapesRaw.UseVisualStyleBackColor = True
        '
        'rbPusleshapesSmoothed
        '
        Me.rbPusleshapesSmoothed.AutoSize = True
        Me.rbPusleshapesSmoothed.Location = New System.Drawing.Point(17, 21)
        Me.rbPusleshapesSmoothed.Name = "rbPusleshapesSmoothed"
        Me.rbPusleshapesSmoothed.Size = New System.Drawing.Size(58, 17)
        Me.rbPusleshapesSmoothed.TabIndex = 0
        Me.rbPusleshapesSmoothed.TabStop = True
        Me.rbPusleshapesSmoothed.Text = "Normal"
        Me.rbPusleshapesSmoothed.UseVisualStyleBackColor = True
        '
        'tabListmodeParameters
        '
        Me.tabListmodeParameters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabListmodeParameters.Controls.Add(Me.TableLayoutPanel2)
        Me.tabListmodeParameters.Controls.Add(Me.Label4)
        Me.tabListmodeParameters.Location = New System.Drawing.Point(4, 19)
        Me.tabListmodeParameters.Name = "tabListmodeParameters"
        Me.tabListmodeParameters.Size = New System.Drawing.Size(808, 358)
        Me.tabListmodeParameters.TabIndex = 2
        Me.tabListmodeParameters.Text = "Listmode parameters"
        Me.tabListmodeParameters.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox5, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox4, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(23, 40)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(763, 270)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnListmodeChannelsToggle)
        Me.GroupBox3.Controls.Add(Me.clbListmodeChannels)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox3.Size = New System.Drawing.Size(234, 250)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Channels"
        '
        'btnListmodeChannelsToggle
        '
        Me.btnListmodeChannelsToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnListmodeChannelsToggle.Location = New System.Drawing.Point(10, 211)
        Me.btnListmodeChannelsToggle.Name = "btnListmodeChannelsToggle"
        Me.btnListmodeChannelsToggle.Size = New System.Drawing.Size(214, 29)
        Me.btnListmodeChannelsToggle.TabIndex = 1
        Me.btnListmodeChannelsToggle.Text = "Select All"
        Me.btnListmodeChannelsToggle.UseVisualStyleBackColor = True
        '
        'clbListmodeChannels
        '
        Me.clbListmodeChannels.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbListmodeChannels.BackColor = System.Drawing.SystemColors.Control
        Me.clbListmodeChannels.CheckOnClick = True
        Me.clbListmodeChannels.FormattingEnabled = True
        Me.clbListmodeChannels.Location = New System.Drawing.Point(10, 23)
        Me.clbListmodeChannels.Margin = New System.Windows.Forms.Padding(10)
        Me.clbListmodeChannels.Name = "clbListmodeChannels"
        Me.clbListmodeChannels.Size = New System.Drawing.Size(214, 154)
        Me.clbListmodeChannels.TabIndex = 0
        Me.clbListmodeChannels.ThreeDCheckBoxes = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnListmodeToggleOutput)
        Me.GroupBox5.Controls.Add(Me.clbListmodeFormat)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(518, 10)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox5.Size = New System.Drawing.Size(235, 250)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Format"
        '
        'btnListmodeToggleOutput
        '
        Me.btnListmodeToggleOutput.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnListmodeToggleOutput.Location = New System.Drawing.Point(10, 211)
        Me.btnListmodeToggleOutput.Name = "btnListmodeToggleOutput"
        Me.btnListmodeToggleOutput.Size = New System.Drawing.Size(215, 29)
        Me.btnListmodeToggleOutput.TabIndex = 1
        Me.btnListmodeToggleOutput.Text = "Select All"
        Me.btnListmodeToggleOutput.UseVisualStyleBackColor = True
        '
        'clbListmodeFormat
        '
        Me.clbListmodeFormat.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbListmodeFormat.BackColor = System.Drawing.SystemColors.Control
        Me.clbListmodeFormat.CheckOnClick = True
        Me.clbListmodeFormat.FormattingEnabled = True
        Me.clbListmodeFormat.Location = New System.Drawing.Point(10, 23)
        Me.clbListmodeFormat.Name = "clbListmodeFormat"
        Me.clbListmodeFormat.Size = New System.Drawing.Size(215, 154)
        Me.clbListmodeFormat.TabIndex = 0
        Me.clbListmodeFormat.ThreeDCheckBoxes = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnListmodeParametersToggle)
        Me.GroupBox4.Controls.Add(Me.clbListmodeParameters)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(264, 10)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox4.Size = New System.Drawing.Size(234, 250)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Parameters"
        '
        'btnListmodeParametersToggle
        '
        Me.btnListmodeParametersToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnListmodeParametersToggle.Location = New System.Drawing.Point(10, 211)
        Me.btnListmodeParametersToggle.Name = "btnListmodeParametersToggle"
        Me.btnListmodeParametersToggle.Size = New System.Drawing.Size(214, 29)
        Me.btnListmodeParametersToggle.TabIndex = 1
        Me.btnListmodeParametersToggle.Text = "Select All"
        Me.btnListmodeParametersToggle.UseVisualStyleBackColor = True
        '
        'clbListmodeParameters
        '
        Me.clbListmodeParameters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbListmodeParameters.BackColor = System.Drawing.SystemColors.Control
        Me.clbListmodeParameters.CheckOnClick = True
        Me.clbListmodeParameters.FormattingEnabled = True
        Me.clbListmodeParameters.Location = New System.Drawing.Point(10, 23)
        Me.clbListmodeParameters.Margin = New System.Windows.Forms.Padding(10)
        Me.clbListmodeParameters.Name = "clbListmodeParameters"
        Me.clbListmodeParameters.Size = New System.Drawing.Size(214, 154)
        Me.clbListmodeParameters.TabIndex = 0
        Me.clbListmodeParameters.ThreeDCheckBoxes = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(138, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Listmode parameter settings"
        '
        'tabAuxilarySensorLogs
        '
        Me.tabAuxilarySensorLogs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabAuxilarySensorLogs.Controls.Add(Me.Label11)
        Me.tabAuxilarySensorLogs.Controls.Add(Me.Label3)
        Me.tabAuxilarySensorLogs.Location = New System.Drawing.Point(4, 19)
        Me.tabAuxilarySensorLogs.Name = "tabAuxilarySensorLogs"
        Me.tabAuxilarySensorLogs.Size = New System.Drawing.Size(808, 358)
        Me.tabAuxilarySensorLogs.TabIndex = 3
        Me.tabAuxilarySensorLogs.Text = "Auxilary sensorlogs"
        Me.tabAuxilarySensorLogs.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(40, 60)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(197, 16)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "This export has no settings "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Auxilary sensorlogs settings"
        '
        'tabIIFimages
        '
        Me.tabIIFimages.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabIIFimages.Controls.Add(Me.GroupBox11)
        Me.tabIIFimages.Controls.Add(Me.GroupBox6)
        Me.tabIIFimages.Controls.Add(Me.lblIIFimages)
        Me.tabIIFimages.Location = New System.Drawing.Point(4, 19)
        Me.tabIIFimages.Name = "tabIIFimages"
        Me.tabIIFimages.Size = New System.Drawing.Size(808, 358)
        Me.tabIIFimages.TabIndex = 4
        Me.tabIIFimages.Text = "IIF parameters"
        Me.tabIIFimages.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.rbIIFOutputDirectory)
        Me.GroupBox11.Controls.Add(Me.rbIIFOutputZipfile)
        Me.GroupBox11.Controls.Add(Me.Label15)
        Me.GroupBox11.Controls.Add(Me.Label12)
        Me.GroupBox11.Controls.Add(Me.cbIIFOutputFormat)
        Me.GroupBox11.Location = New System.Drawing.Point(252, 57)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(183, 163)
        Me.GroupBox11.TabIndex = 2
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Output options"
        '
        'rbIIFOutputDirectory
        '
        Me.rbIIFOutputDirectory.AutoSize = True
        Me.rbIIFOutputDirectory.Location = New System.Drawing.Point(74, 77)
        Me.rbIIFOutputDirectory.Name = "rbIIFOutputDirectory"
        Me.rbIIFOutputDirectory.Size = New System.Drawing.Size(67, 17)
        Me.rbIIFOutputDirectory.TabIndex = 4
        Me.rbIIFOutputDirectory.TabStop = True
        Me.rbIIFOutputDirectory.Text = "Directory"
        Me.rbIIFOutputDirectory.UseVisualStyleBackColor = True
        '
        'rbIIFOutputZipfile
        '
        Me.rbIIFOutputZipfile.AutoSize = True
        Me.rbIIFOutputZipfile.Location = New System.Drawing.Point(74, 58)
        Me.rbIIFOutputZipfile.Name = "rbIIFOutputZipfile"
        Me.rbIIFOutputZipfile.Size = New System.Drawing.Size(56, 17)
        Me.rbIIFOutputZipfile.TabIndex = 3
        Me.rbIIFOutputZipfile.TabStop = True
        Me.rbIIFOutputZipfile.Text = "Zip file"
        Me.rbIIFOutputZipfile.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 58)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(44, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Storage"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(39, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Format"
        '
        'cbIIFOutputFormat
        '
        Me.cbIIFOutputFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIIFOutputFormat.FormattingEnabled = True
        Me.cbIIFOutputFormat.Items.AddRange(New Object() {"Jpeg", "Png", "Gif", "Bmp", "Emf", "Wmf", "Tiff"})
        Me.cbIIFOutputFormat.Location = New System.Drawing.Point(74, 25)
        Me.cbIIFOutputFormat.Name = "cbIIFOutputFormat"
        Me.cbIIFOutputFormat.Size = New System.Drawing.Size(78, 21)
        Me.cbIIFOutputFormat.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cbIIFBackgroundImage)
        Me.GroupBox6.Controls.Add(Me.cbIIFUncroppedWithScalebar)
        Me.GroupBox6.Controls.Add(Me.cbIIFUncropped)
        Me.GroupBox6.Controls.Add(Me.cbIIFCroppedWithScalebar)
        Me.GroupBox6.Controls.Add(Me.cbIIFCropped)
        Me.GroupBox6.Location = New System.Drawing.Point(23, 57)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(200, 163)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Picture exports"
        '
        'cbIIFBackgroundImage
        '
        Me.cbIIFBackgroundImage.AutoSize = True
        Me.cbIIFBackgroundImage.Location = New System.Drawing.Point(16, 123)
        Me.cbIIFBackgroundImage.Name = "cbIIFBackgroundImage"
        Me.cbIIFBackgroundImage.Size = New System.Drawing.Size(115, 17)
        Me.cbIIFBackgroundImage.TabIndex = 4
        Me.cbIIFBackgroundImage.Text = "Background image"
        Me.cbIIFBackgroundImage.UseVisualStyleBackColor = True
        '
        'cbIIFUncroppedWithScalebar
        '
        Me.cbIIFUncroppedWithScalebar.AutoSize = True
        Me.cbIIFUncroppedWithScalebar.Location = New System.Drawing.Point(16, 100)
        Me.cbIIFUncroppedWithScalebar.Name = "cbIIFUncroppedWithScalebar"
        Me.cbIIFUncroppedWithScalebar.Size = New System.Drawing.Size(144, 17)
        Me.cbIIFUncroppedWithScalebar.TabIndex = 3
        Me.cbIIFUncroppedWithScalebar.Text = "Uncropped with scalebar"
        Me.cbIIFUncroppedWithScalebar.UseVisualStyleBackColor = True
        '
        'cbIIFUncropped
        '
        Me.cbIIFUncropped.AutoSize = True
        Me.cbIIFUncropped.Location = New System.Drawing.Point(16, 77)
        Me.cbIIFUncropped.Name = "cbIIFUncropped"
        Me.cbIIFUncropped.Size = New System.Drawing.Size(79, 17)
        Me.cbIIFUncropped.TabIndex = 2
        Me.cbIIFUncropped.Text = "Uncropped"
        Me.cbIIFUncropped.UseVisualStyleBackColor = True
        '
        'cbIIFCroppedWithScalebar
        '
        Me.cbIIFCroppedWithScalebar.AutoSize = True
        Me.cbIIFCroppedWithScalebar.Location = New System.Drawing.Point(16, 54)
        Me.cbIIFCroppedWithScalebar.Name = "cbIIFCroppedWithScalebar"
        Me.cbIIFCroppedWithScalebar.Size = New System.Drawing.Size(131, 17)
        Me.cbIIFCroppedWithScalebar.TabIndex = 1
        Me.cbIIFCroppedWithScalebar.Text = "Cropped with scalebar"
        Me.cbIIFCroppedWithScalebar.UseVisualStyleBackColor = True
        '
        'cbIIFCropped
        '
        Me.cbIIFCropped.AutoSize = True
        Me.cbIIFCropped.Location = New System.Drawing.Point(16, 30)
        Me.cbIIFCropped.Name = "cbIIFCropped"
        Me.cbIIFCropped.Size = New System.Drawing.Size(66, 17)
        Me.cbIIFCropped.TabIndex = 0
        Me.cbIIFCropped.Text = "Cropped"
        Me.cbIIFCropped.UseVisualStyleBackColor = True
        '
        'lblIIFimages
        '
        Me.lblIIFimages.AutoSize = True
        Me.lblIIFimages.Location = New System.Drawing.Point(20, 20)
        Me.lblIIFimages.Name = "lblIIFimages"
        Me.lblIIFimages.Size = New System.Drawing.Size(96, 13)
        Me.lblIIFimages.TabIndex = 0
        Me.lblIIFimages.Text = "lIIF images settings"
        '
        'tabStatisticsPerSet
        '
        Me.tabStatisticsPerSet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabStatisticsPerSet.Controls.Add(Me.TableLayoutPanel3)
        Me.tabStatisticsPerSet.Controls.Add(Me.lblMeanParametersSettings)
        Me.tabStatisticsPerSet.Location = New System.Drawing.Point(4, 19)
        Me.tabStatisticsPerSet.Name = "tabStatisticsPerSet"
        Me.tabStatisticsPerSet.Size = New System.Drawing.Size(808, 358)
        Me.tabStatisticsPerSet.TabIndex = 5
        Me.tabStatisticsPerSet.Text = "Statistics per set"
        Me.tabStatisticsPerSet.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 4
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox12, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox13, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox14, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox15, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(23, 40)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(763, 270)
        Me.TableLayoutPanel3.TabIndex = 10
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.btnStatisticsChannelsToggle)
        Me.GroupBox12.Controls.Add(Me.clbStatisticsChannels)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox12.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox12.Size = New System.Drawing.Size(170, 250)
        Me.GroupBox12.TabIndex = 10
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Channels"
        '
        'btnStatisticsChannelsToggle
        '
        Me.btnStatisticsChannelsToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnStatisticsChannelsToggle.Location = New System.Drawing.Point(10, 211)
        Me.btnStatisticsChannelsToggle.Name = "btnStatisticsChannelsToggle"
        Me.btnStatisticsChannelsToggle.Size = New System.Drawing.Size(150, 29)
        Me.btnStatisticsChannelsToggle.TabIndex = 1
        Me.btnStatisticsChannelsToggle.Text = "Select All"
        Me.btnStatisticsChannelsToggle.UseVisualStyleBackColor = True
        '
        'clbStatisticsChannels
        '
        Me.clbStatisticsChannels.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbStatisticsChannels.BackColor = System.Drawing.SystemColors.Control
        Me.clbStatisticsChannels.CheckOnClick = True
        Me.clbStatisticsChannels.FormattingEnabled = True
        Me.clbStatisticsChannels.Location = New System.Drawing.Point(10, 23)
        Me.clbStatisticsChannels.Margin = New System.Windows.Forms.Padding(10)
        Me.clbStatisticsChannels.Name = "clbStatisticsChannels"
        Me.clbStatisticsChannels.Size = New System.Drawing.Size(150, 169)
        Me.clbStatisticsChannels.TabIndex = 0
        Me.clbStatisticsChannels.ThreeDCheckBoxes = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.btnStatisticsFormatsToggle)
        Me.GroupBox13.Controls.Add(Me.clbStatisticsFormats)
        Me.GroupBox13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox13.Location = New System.Drawing.Point(580, 10)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox13.Size = New System.Drawing.Size(173, 250)
        Me.GroupBox13.TabIndex = 7
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Format"
        '
        'btnStatisticsFormatsToggle
        '
        Me.btnStatisticsFormatsToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnStatisticsFormatsToggle.Location = New System.Drawing.Point(10, 211)
        Me.btnStatisticsFormatsToggle.Name = "btnStatisticsFormatsToggle"
        Me.btnStatisticsFormatsToggle.Size = New System.Drawing.Size(153, 29)
        Me.btnStatisticsFormatsToggle.TabIndex = 1
        Me.btnStatisticsFormatsToggle.Text = "Select All"
        Me.btnStatisticsFormatsToggle.UseVisualStyleBackColor = True
        '
        'clbStatisticsFormats
        '
        Me.clbStatisticsFormats.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbStatisticsFormats.BackColor = System.Drawing.SystemColors.Control
        Me.clbStatisticsFormats.CheckOnClick = True
        Me.clbStatisticsFormats.FormattingEnabled = True
        Me.clbStatisticsFormats.Location = New System.Drawing.Point(10, 23)
        Me.clbStatisticsFormats.Name = "clbStatisticsFormats"
        Me.clbStatisticsFormats.Size = New System.Drawing.Size(153, 169)
        Me.clbStatisticsFormats.TabIndex = 0
        Me.clbStatisticsFormats.ThreeDCheckBoxes = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.btnStatisticsParametersToggle)
        Me.GroupBox14.Controls.Add(Me.clbStatisticsParameters)
        Me.GroupBox14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox14.Location = New System.Drawing.Point(200, 10)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox14.Size = New System.Drawing.Size(170, 250)
        Me.GroupBox14.TabIndex = 6
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Parameters"
        '
        'btnStatisticsParametersToggle
        '
        Me.btnStatisticsParametersToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnStatisticsParametersToggle.Location = New System.Drawing.Point(10, 211)
        Me.btnStatisticsParametersToggle.Name = "btnStatisticsParametersToggle"
        Me.btnStatisticsParametersToggle.Size = New System.Drawing.Size(150, 29)
        Me.btnStatisticsParametersToggle.TabIndex = 1
        Me.btnStatisticsParametersToggle.Text = "Select All"
        Me.btnStatisticsParametersToggle.UseVisualStyleBackColor = True
        '
        'clbStatisticsParameters
        '
        Me.clbStatisticsParameters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbStatisticsParameters.BackColor = System.Drawing.SystemColors.Control
        Me.clbStatisticsParameters.CheckOnClick = True
        Me.clbStatisticsParameters.FormattingEnabled = True
        Me.clbStatisticsParameters.Location = New System.Drawing.Point(10, 23)
        Me.clbStatisticsParameters.Margin = New System.Windows.Forms.Padding(10)
        Me.clbStatisticsParameters.Name = "clbStatisticsParameters"
        Me.clbStatisticsParameters.Size = New System.Drawing.Size(150, 169)
        Me.clbStatisticsParameters.TabIndex = 0
        Me.clbStatisticsParameters.ThreeDCheckBoxes = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.clbStatisticsCalculations)
        Me.GroupBox15.Controls.Add(Me.btnStatisticsCalculationsToggle)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox15.Location = New System.Drawing.Point(390, 10)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupBox15.Size = New System.Drawing.Size(170, 250)
        Me.GroupBox15.TabIndex = 11
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Statistics"
        '
        'clbStatisticsCalculations
        '
        Me.clbStatisticsCalculations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbStatisticsCalculations.BackColor = System.Drawing.SystemColors.Control
        Me.clbStatisticsCalculations.CheckOnClick = True
        Me.clbStatisticsCalculations.FormattingEnabled = True
        Me.clbStatisticsCalculations.Location = New System.Drawing.Point(10, 23)
        Me.clbStatisticsCalculations.Margin = New System.Windows.Forms.Padding(10)
        Me.clbStatisticsCalculations.Name = "clbStatisticsCalculations"
        Me.clbStatisticsCalculations.Size = New System.Drawing.Size(150, 169)
        Me.clbStatisticsCalculations.TabIndex = 3
        Me.clbStatisticsCalculations.ThreeDCheckBoxes = True
        '
        'btnStatisticsCalculationsToggle
        '
        Me.btnStatisticsCalculationsToggle.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnStatisticsCalculationsToggle.Location = New System.Drawing.Point(10, 211)
        Me.btnStatisticsCalculationsToggle.Name = "btnStatisticsCalculationsToggle"
        Me.btnStatisticsCalculationsToggle.Size = New System.Drawing.Size(150, 29)
        Me.btnStatisticsCalculationsToggle.TabIndex = 2
        Me.btnStatisticsCalculationsToggle.Text = "Select All"
        Me.btnStatisticsCalculationsToggle.UseVisualStyleBackColor = True
        '
        'lblMeanParametersSettings
        '
        Me.lblMeanParametersSettings.AutoSize = True
        Me.lblMeanParametersSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMeanParametersSettings.Location = New System.Drawing.Point(20, 20)
        Me.lblMeanParametersSettings.Name = "lblMeanParametersSettings"
        Me.lblMeanParametersSettings.Size = New System.Drawing.Size(84, 13)
        Me.lblMeanParametersSettings.TabIndex = 0
        Me.lblMeanParametersSettings.Text = "Statistics per set"
        '
        'tabGenerateOverviewImage
        '
        Me.tabGenerateOverviewImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabGenerateOverviewImage.Controls.Add(Me.GroupBox7)
        Me.tabGenerateOverviewImage.Controls.Add(Me.Label1)
        Me.tabGenerateOverviewImage.Location = New System.Drawing.Point(4, 19)
        Me.tabGenerateOverviewImage.Name = "tabGenerateOverviewImage"
        Me.tabGenerateOverviewImage.Size = New System.Drawing.Size(808, 358)
        Me.tabGenerateOverviewImage.TabIndex = 6
        Me.tabGenerateOverviewImage.Text = "Overview image"
        Me.tabGenerateOverviewImage.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cbOverviewImageAddParticleId)
        Me.GroupBox7.Controls.Add(Me.Label7)
        Me.GroupBox7.Controls.Add(Me.nudOverviewImagePreferredWidth)
        Me.GroupBox7.Controls.Add(Me.cbOverviewImageFormat)
        Me.GroupBox7.Controls.Add(Me.cbOverviewImageUsePreferredWidth)
        Me.GroupBox7.Controls.Add(Me.cbOverviewImageAddScalebar)
        Me.GroupBox7.Location = New System.Drawing.Point(23, 51)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(300, 154)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Picture options"
        '
        'cbOverviewImageAddParticleId
        '
        Me.cbOverviewImageAddParticleId.AutoSize = True
        Me.cbOverviewImageAddParticleId.Location = New System.Drawing.Point(15, 57)
        Me.cbOverviewImageAddParticleId.Name = "cbOverviewImageAddParticleId"
        Me.cbOverviewImageAddParticleId.Size = New System.Drawing.Size(93, 17)
        Me.cbOverviewImageAddParticleId.TabIndex = 5
        Me.cbOverviewImageAddParticleId.Text = "Add particle id"
        Me.cbOverviewImageAddParticleId.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 106)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Output format"
        '
        'nudOverviewImagePreferredWidth
        '
        Me.nudOverviewImagePreferredWidth.Location = New System.Drawing.Point(142, 77)
        Me.nudOverviewImagePreferredWidth.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudOverviewImagePreferredWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudOverviewImagePreferredWidth.Name = "nudOverviewImagePreferredWidth"
        Me.nudOverviewImagePreferredWidth.Size = New System.Drawing.Size(120, 20)
        Me.nudOverviewImagePreferredWidth.TabIndex = 2
        Me.nudOverviewImagePreferredWidth.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'cbOverviewImageFormat
        '
        Me.cbOverviewImageFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOverviewImageFormat.FormattingEnabled = True
        Me.cbOverviewImageFormat.Items.AddRange(New Object() {"Jpeg", "Png", "Gif", "Bmp", "Emf", "Wmf", "Tiff"})
        Me.cbOverviewImageFormat.Location = New System.Drawing.Point(141, 103)
        Me.cbOverviewImageFormat.Name = "cbOverviewImageFormat"
        Me.cbOverviewImageFormat.Size = New System.Drawing.Size(121, 21)
        Me.cbOverviewImageFormat.TabIndex = 3
        '
        'cbOverviewImageUsePreferredWidth
        '
        Me.cbOverviewImageUsePreferredWidth.AutoSize = True
        Me.cbOverviewImageUsePreferredWidth.Location = New System.Drawing.Point(15, 80)
        Me.cbOverviewImageUsePreferredWidth.Name = "cbOverviewImageUsePreferredWidth"
        Me.cbOverviewImageUsePreferredWidth.Size = New System.Drawing.Size(112, 17)
        Me.cbOverviewImageUsePreferredWidth.TabIndex = 1
        Me.cbOverviewImageUsePreferredWidth.Text = "Set target width to"
        Me.cbOverviewImageUsePreferredWidth.UseVisualStyleBackColor = True
        '
        'cbOverviewImageAddScalebar
        '
        Me.cbOverviewImageAddScalebar.AutoSize = True
        Me.cbOverviewImageAddScalebar.Location = New System.Drawing.Point(15, 34)
        Me.cbOverviewImageAddScalebar.Name = "cbOverviewImageAddScalebar"
        Me.cbOverviewImageAddScalebar.Size = New System.Drawing.Size(88, 17)
        Me.cbOverviewImageAddScalebar.TabIndex = 0
        Me.cbOverviewImageAddScalebar.Text = "Add scalebar"
        Me.cbOverviewImageAddScalebar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Overview image settings"
        '
        'tabGPSData
        '
        Me.tabGPSData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabGPSData.Controls.Add(Me.Label13)
        Me.tabGPSData.Controls.Add(Me.Label2)
        Me.tabGPSData.Location = New System.Drawing.Point(4, 19)
        Me.tabGPSData.Name = "tabGPSData"
        Me.tabGPSData.Size = New System.Drawing.Size(808, 358)
        Me.tabGPSData.TabIndex = 7
        Me.tabGPSData.Text = "GPS data"
        Me.tabGPSData.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(40, 60)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(197, 16)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "This export has no settings "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "GPS data settings"
        '
        'tabCYZdata
        '
        Me.tabCYZdata.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabCYZdata.Controls.Add(Me.Label14)
        Me.tabCYZdata.Controls.Add(Me.Label6)
        Me.tabCYZdata.Location = New System.Drawing.Point(4, 19)
        Me.tabCYZdata.Name = "tabCYZdata"
        Me.tabCYZdata.Size = New System.Drawing.Size(808, 358)
        Me.tabCYZdata.TabIndex = 9
        Me.tabCYZdata.Text = "CYZ data"
        Me.tabCYZdata.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(40, 60)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(197, 16)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "This export has no settings "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "CYZ export settings"
        '
        'tabMeansPerSetPerFile
        '
        Me.tabMeansPerSetPerFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabMeansPerSetPerFile.Controls.Add(Me.Label17)
        Me.tabMeansPerSetPerFile.Controls.Add(Me.Label16)
        Me.tabMeansPerSetPerFile.Location = New System.Drawing.Point(4, 19)
        Me.tabMeansPerSetPerFile.Name = "tabMeansPerSetPerFile"
        Me.tabMeansPerSetPerFile.Size = New System.Drawing.Size(808, 358)
        Me.tabMeansPerSetPerFile.TabIndex = 10
        Me.tabMeansPerSetPerFile.Text = "Means Per Set Per File"
        Me.tabMeansPerSetPerFile.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(40, 60)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(197, 16)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "This export has no settings "
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(20, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(108, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Means per set per file"
        '
        'lblSelectedFiles
        '
        Me.lblSelectedFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectedFiles.AutoSize = True
        Me.lblSelectedFiles.Location = New System.Drawing.Point(35, 583)
        Me.lblSelectedFiles.Name = "lblSelectedFiles"
        Me.lblSelectedFiles.Size = New System.Drawing.Size(76, 13)
        Me.lblSelectedFiles.TabIndex = 3
        Me.lblSelectedFiles.Text = "Selected Files:"
        '
        'btnRunInteractive
        '
        Me.btnRunInteractive.Location = New System.Drawing.Point(3, 3)
        Me.btnRunInteractive.Name = "btnRunInteractive"
        Me.btnRunInteractive.Size = New System.Drawing.Size(101, 23)
        Me.btnRunInteractive.TabIndex = 4
        Me.btnRunInteractive.Text = "Run Interactive"
        Me.btnRunInteractive.UseVisualStyleBackColor = True
        '
        'dlgDBExportNew
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(1089, 616)
        Me.Controls.Add(Me.lblSelectedFiles)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgDBExportNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Exports"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.tcExportSettings.ResumeLayout(False)
        Me.tabSummaryTextFile.ResumeLayout(False)
        Me.tabSummaryTextFile.PerformLayout()
        Me.tabRawPulseshapes.ResumeLayout(False)
        Me.tabRawPulseshapes.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.tabListmodeParameters.ResumeLayout(False)
        Me.tabListmodeParameters.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.tabAuxilarySensorLogs.ResumeLayout(False)
        Me.tabAuxilarySensorLogs.PerformLayout()
        Me.tabIIFimages.ResumeLayout(False)
        Me.tabIIFimages.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tabStatisticsPerSet.ResumeLayout(False)
        Me.tabStatisticsPerSet.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.tabGenerateOverviewImage.ResumeLayout(False)
        Me.tabGenerateOverviewImage.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.nudOverviewImagePreferredWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabGPSData.ResumeLayout(False)
        Me.tabGPSData.PerformLayout()
        Me.tabCYZdata.ResumeLayout(False)
        Me.tabCYZdata.PerformLayout()
        Me.tabMeansPerSetPerFile.ResumeLayout(False)
        Me.tabMeansPerSetPerFile.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCommonOutputDirectory As System.Windows.Forms.Label
    Friend WithEvents tbSettingsfile As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tcExportSettings As System.Windows.Forms.TabControl
    Friend WithEvents tabSummaryTextFile As System.Windows.Forms.TabPage
    Friend WithEvents tabRawPulseshapes As System.Windows.Forms.TabPage
    Friend WithEvents tabListmodeParameters As System.Windows.Forms.TabPage
    Friend WithEvents tabAuxilarySensorLogs As System.Windows.Forms.TabPage
    Friend WithEvents tabIIFimages As System.Windows.Forms.TabPage
    Friend WithEvents tabStatisticsPerSet As System.Windows.Forms.TabPage
    Friend WithEvents tabGenerateOverviewImage As System.Windows.Forms.TabPage
    Friend WithEvents tabGPSData As System.Windows.Forms.TabPage
    Friend WithEvents lblSummaryTextfileSettings As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblIIFimages As System.Windows.Forms.Label
    Friend WithEvents lblMeanParametersSettings As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnListmodeToggleOutput As System.Windows.Forms.Button
    Friend WithEvents clbListmodeFormat As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnLoadExportSettings As System.Windows.Forms.Button
    Friend WithEvents btnSaveExportSettings As System.Windows.Forms.Button
    Friend WithEvents tabCYZdata As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents nudOverviewImagePreferredWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbOverviewImageUsePreferredWidth As System.Windows.Forms.CheckBox
    Friend WithEvents cbOverviewImageAddScalebar As System.Windows.Forms.CheckBox
    Friend WithEvents cbOverviewImageFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectedFiles As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPulseshapesUnsmoothed As System.Windows.Forms.RadioButton
    Friend WithEvents rbPulseshapesRaw As System.Windows.Forms.RadioButton
    Friend WithEvents rbPusleshapesSmoothed As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnListmodeChannelsToggle As System.Windows.Forms.Button
    Friend WithEvents clbListmodeChannels As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnListmodeParametersToggle As System.Windows.Forms.Button
    Friend WithEvents clbListmodeParameters As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents btnListmodeSetsToggle As System.Windows.Forms.Button
    Friend WithEvents clbSets As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents clbExports As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnSelectOutputDirectory As System.Windows.Forms.Button
    Friend WithEvents tbOutputDirectory As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents rbIIFOutputDirectory As System.Windows.Forms.RadioButton
    Friend WithEvents rbIIFOutputZipfile As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbIIFOutputFormat As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cbIIFBackgroundImage As System.Windows.Forms.CheckBox
    Friend WithEvents cbIIFUncroppedWithScalebar As System.Windows.Forms.CheckBox
    Friend WithEvents cbIIFUncropped As System.Windows.Forms.CheckBox
    Friend WithEvents cbIIFCroppedWithScalebar As System.Windows.Forms.CheckBox
    Friend WithEvents cbIIFCropped As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents btnStatisticsChannelsToggle As System.Windows.Forms.Button
    Friend WithEvents clbStatisticsChannels As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnStatisticsParametersToggle As System.Windows.Forms.Button
    Friend WithEvents clbStatisticsParameters As System.Windows.Forms.CheckedListBox
    Friend WithEvents tabMeansPerSetPerFile As System.Windows.Forms.TabPage
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents btnStatisticsFormatsToggle As System.Windows.Forms.Button
    Friend WithEvents clbStatisticsFormats As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents clbStatisticsCalculations As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnStatisticsCalculationsToggle As System.Windows.Forms.Button
    Friend WithEvents cbOverviewImageAddParticleId As System.Windows.Forms.CheckBox
    Friend WithEvents btnRunInteractive As System.Windows.Forms.Button
End Class
End Namespace
