<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPreferences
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
        Me.tabPages = New System.Windows.Forms.TabControl()
        Me.tblButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tpFileHandling = New System.Windows.Forms.TabPage()
        Me.tblFileHandling = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStartupFiles = New System.Windows.Forms.Label()
        Me.cmbStartupFiles = New System.Windows.Forms.ComboBox()
        Me.chkSingleFileOpen = New System.Windows.Forms.CheckBox()
        Me.lblMaxParallelExport = New System.Windows.Forms.Label()
        Me.nudMaxParallelExport = New System.Windows.Forms.NumericUpDown()
        Me.tpFolders = New System.Windows.Forms.TabPage()
        Me.ctrlFolders = New SolraVik.GUI.DBFolderListUserControl()
        Me.tblFolderButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnAddFolder = New System.Windows.Forms.Button()
        Me.btnDefaultFolders = New System.Windows.Forms.Button()
        Me.tpDataProcessing = New System.Windows.Forms.TabPage()
        Me.tblDataProcessing = New System.Windows.Forms.TableLayoutPanel()
        Me.lblChannelViz = New System.Windows.Forms.Label()
        Me.cmbChannelViz = New System.Windows.Forms.ComboBox()
        Me.chkParticleReducer = New System.Windows.Forms.CheckBox()
        Me.lblParticleReducer = New System.Windows.Forms.Label()
        Me.nudParticleReducer = New System.Windows.Forms.NumericUpDown()
        Me.chkOverrideCoreSpeed = New System.Windows.Forms.CheckBox()
        Me.lblCoreSpeed = New System.Windows.Forms.Label()
        Me.nudCoreSpeed = New System.Windows.Forms.NumericUpDown()
        Me.chkOverrideBeamWidth = New System.Windows.Forms.CheckBox()
        Me.lblBeamWidth = New System.Windows.Forms.Label()
        Me.nudBeamWidth = New System.Windows.Forms.NumericUpDown()
        Me.chkSpikeFilter = New System.Windows.Forms.CheckBox()
        Me.tpPlots = New System.Windows.Forms.TabPage()
        Me.pgPlots = New System.Windows.Forms.PropertyGrid()
        Me.tpParticleViewer = New System.Windows.Forms.TabPage()
        Me.pgParticleViewer = New System.Windows.Forms.PropertyGrid()
        Me.tpRemote = New System.Windows.Forms.TabPage()
        Me.tblRemote = New System.Windows.Forms.TableLayoutPanel()
        Me.lblRemoteMode = New System.Windows.Forms.Label()
        Me.cmbRemoteMode = New System.Windows.Forms.ComboBox()
        Me.lblRemoteAddress = New System.Windows.Forms.Label()
        Me.txtRemoteAddress = New System.Windows.Forms.TextBox()
        Me.lblRemoteBandwidth = New System.Windows.Forms.Label()
        Me.nudRemoteBandwidth = New System.Windows.Forms.NumericUpDown()
        Me.lblRemoteUser = New System.Windows.Forms.Label()
        Me.txtRemoteUser = New System.Windows.Forms.TextBox()
        Me.tpReset = New System.Windows.Forms.TabPage()
        Me.tblReset = New System.Windows.Forms.TableLayoutPanel()
        Me.chkResetLayout = New System.Windows.Forms.CheckBox()
        Me.chkResetSettings = New System.Windows.Forms.CheckBox()
        Me.chkResetDBColumns = New System.Windows.Forms.CheckBox()
        Me.tabPages.SuspendLayout()
        Me.tblButtons.SuspendLayout()
        Me.tpFileHandling.SuspendLayout()
        Me.tblFileHandling.SuspendLayout()
        CType(Me.nudMaxParallelExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpFolders.SuspendLayout()
        Me.tblFolderButtons.SuspendLayout()
        Me.tpDataProcessing.SuspendLayout()
        Me.tblDataProcessing.SuspendLayout()
        CType(Me.nudParticleReducer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCoreSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBeamWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpPlots.SuspendLayout()
        Me.tpParticleViewer.SuspendLayout()
        Me.tpRemote.SuspendLayout()
        Me.tblRemote.SuspendLayout()
        CType(Me.nudRemoteBandwidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpReset.SuspendLayout()
        Me.tblReset.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabPages
        '
        Me.tabPages.Controls.Add(Me.tpFileHandling)
        Me.tabPages.Controls.Add(Me.tpFolders)
        Me.tabPages.Controls.Add(Me.tpDataProcessing)
        Me.tabPages.Controls.Add(Me.tpPlots)
        Me.tabPages.Controls.Add(Me.tpParticleViewer)
        Me.tabPages.Controls.Add(Me.tpRemote)
        Me.tabPages.Controls.Add(Me.tpReset)
        Me.tabPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPages.Location = New System.Drawing.Point(0, 0)
        Me.tabPages.Name = "tabPages"
        Me.tabPages.SelectedIndex = 0
        Me.tabPages.Size = New System.Drawing.Size(484, 356)
        Me.tabPages.TabIndex = 0
        '
        'tpFileHandling
        '
        Me.tpFileHandling.Controls.Add(Me.tblFileHandling)
        Me.tpFileHandling.Location = New System.Drawing.Point(4, 22)
        Me.tpFileHandling.Name = "tpFileHandling"
        Me.tpFileHandling.Padding = New System.Windows.Forms.Padding(6)
        Me.tpFileHandling.Size = New System.Drawing.Size(476, 330)
        Me.tpFileHandling.TabIndex = 0
        Me.tpFileHandling.Text = "File handling"
        Me.tpFileHandling.UseVisualStyleBackColor = True
        '
        'tblFileHandling
        '
        Me.tblFileHandling.ColumnCount = 2
        Me.tblFileHandling.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.tblFileHandling.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblFileHandling.Controls.Add(Me.lblStartupFiles, 0, 0)
        Me.tblFileHandling.Controls.Add(Me.cmbStartupFiles, 1, 0)
        Me.tblFileHandling.Controls.Add(Me.chkSingleFileOpen, 0, 1)
        Me.tblFileHandling.Controls.Add(Me.lblMaxParallelExport, 0, 2)
        Me.tblFileHandling.Controls.Add(Me.nudMaxParallelExport, 1, 2)
        Me.tblFileHandling.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblFileHandling.Location = New System.Drawing.Point(6, 6)
        Me.tblFileHandling.Name = "tblFileHandling"
        Me.tblFileHandling.RowCount = 4
        Me.tblFileHandling.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblFileHandling.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblFileHandling.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblFileHandling.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblFileHandling.Size = New System.Drawing.Size(464, 318)
        Me.tblFileHandling.TabIndex = 0
        '
        'lblStartupFiles
        '
        Me.lblStartupFiles.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStartupFiles.AutoSize = True
        Me.lblStartupFiles.Name = "lblStartupFiles"
        Me.lblStartupFiles.Text = "Data files of an opened workspace:"
        '
        'cmbStartupFiles
        '
        Me.cmbStartupFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStartupFiles.Name = "cmbStartupFiles"
        Me.cmbStartupFiles.TabIndex = 0
        Me.cmbStartupFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'chkSingleFileOpen
        '
        Me.tblFileHandling.SetColumnSpan(Me.chkSingleFileOpen, 2)
        Me.chkSingleFileOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSingleFileOpen.Name = "chkSingleFileOpen"
        Me.chkSingleFileOpen.TabIndex = 1
        Me.chkSingleFileOpen.AutoSize = True
        Me.chkSingleFileOpen.Text = "Open one data file at a time"
        Me.chkSingleFileOpen.UseVisualStyleBackColor = True
        '
        'lblMaxParallelExport
        '
        Me.lblMaxParallelExport.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMaxParallelExport.AutoSize = True
        Me.lblMaxParallelExport.Name = "lblMaxParallelExport"
        Me.lblMaxParallelExport.Text = "Files exported in parallel (0 = no limit):"
        '
        'nudMaxParallelExport
        '
        Me.nudMaxParallelExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudMaxParallelExport.Name = "nudMaxParallelExport"
        Me.nudMaxParallelExport.TabIndex = 2
        Me.nudMaxParallelExport.DecimalPlaces = 0
        Me.nudMaxParallelExport.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudMaxParallelExport.Maximum = New Decimal(New Integer() {64, 0, 0, 0})
        '
        'tpFolders
        '
        Me.tpFolders.Controls.Add(Me.ctrlFolders)
        Me.tpFolders.Controls.Add(Me.tblFolderButtons)
        Me.tpFolders.Location = New System.Drawing.Point(4, 22)
        Me.tpFolders.Name = "tpFolders"
        Me.tpFolders.Padding = New System.Windows.Forms.Padding(6)
        Me.tpFolders.Size = New System.Drawing.Size(476, 330)
        Me.tpFolders.TabIndex = 1
        Me.tpFolders.Text = "Database folders"
        Me.tpFolders.UseVisualStyleBackColor = True
        '
        'ctrlFolders
        '
        Me.ctrlFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlFolders.Location = New System.Drawing.Point(6, 6)
        Me.ctrlFolders.Name = "ctrlFolders"
        Me.ctrlFolders.Size = New System.Drawing.Size(464, 283)
        Me.ctrlFolders.TabIndex = 0
        '
        'tblFolderButtons
        '
        Me.tblFolderButtons.Controls.Add(Me.btnAddFolder)
        Me.tblFolderButtons.Controls.Add(Me.btnDefaultFolders)
        Me.tblFolderButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tblFolderButtons.Location = New System.Drawing.Point(6, 289)
        Me.tblFolderButtons.Name = "tblFolderButtons"
        Me.tblFolderButtons.Size = New System.Drawing.Size(464, 35)
        Me.tblFolderButtons.TabIndex = 1
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(110, 25)
        Me.btnAddFolder.TabIndex = 0
        Me.btnAddFolder.Text = "Add folder..."
        Me.btnAddFolder.UseVisualStyleBackColor = True
        '
        'btnDefaultFolders
        '
        Me.btnDefaultFolders.Name = "btnDefaultFolders"
        Me.btnDefaultFolders.Size = New System.Drawing.Size(110, 25)
        Me.btnDefaultFolders.TabIndex = 1
        Me.btnDefaultFolders.Text = "Default folders"
        Me.btnDefaultFolders.UseVisualStyleBackColor = True
        '
        'tpDataProcessing
        '
        Me.tpDataProcessing.Controls.Add(Me.tblDataProcessing)
        Me.tpDataProcessing.Location = New System.Drawing.Point(4, 22)
        Me.tpDataProcessing.Name = "tpDataProcessing"
        Me.tpDataProcessing.Padding = New System.Windows.Forms.Padding(6)
        Me.tpDataProcessing.Size = New System.Drawing.Size(476, 330)
        Me.tpDataProcessing.TabIndex = 2
        Me.tpDataProcessing.Text = "Data processing"
        Me.tpDataProcessing.UseVisualStyleBackColor = True
        '
        'tblDataProcessing
        '
        Me.tblDataProcessing.ColumnCount = 2
        Me.tblDataProcessing.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.tblDataProcessing.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblDataProcessing.Controls.Add(Me.lblChannelViz, 0, 0)
        Me.tblDataProcessing.Controls.Add(Me.cmbChannelViz, 1, 0)
        Me.tblDataProcessing.Controls.Add(Me.chkParticleReducer, 0, 1)
        Me.tblDataProcessing.Controls.Add(Me.lblParticleReducer, 0, 2)
        Me.tblDataProcessing.Controls.Add(Me.nudParticleReducer, 1, 2)
        Me.tblDataProcessing.Controls.Add(Me.chkOverrideCoreSpeed, 0, 3)
        Me.tblDataProcessing.Controls.Add(Me.lblCoreSpeed, 0, 4)
        Me.tblDataProcessing.Controls.Add(Me.nudCoreSpeed, 1, 4)
        Me.tblDataProcessing.Controls.Add(Me.chkOverrideBeamWidth, 0, 5)
        Me.tblDataProcessing.Controls.Add(Me.lblBeamWidth, 0, 6)
        Me.tblDataProcessing.Controls.Add(Me.nudBeamWidth, 1, 6)
        Me.tblDataProcessing.Controls.Add(Me.chkSpikeFilter, 0, 7)
        Me.tblDataProcessing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblDataProcessing.Location = New System.Drawing.Point(6, 6)
        Me.tblDataProcessing.Name = "tblDataProcessing"
        Me.tblDataProcessing.RowCount = 9
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblDataProcessing.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblDataProcessing.Size = New System.Drawing.Size(464, 318)
        Me.tblDataProcessing.TabIndex = 0
        '
        'lblChannelViz
        '
        Me.lblChannelViz.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblChannelViz.AutoSize = True
        Me.lblChannelViz.Name = "lblChannelViz"
        Me.lblChannelViz.Text = "Channel visualisation:"
        '
        'cmbChannelViz
        '
        Me.cmbChannelViz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbChannelViz.Name = "cmbChannelViz"
        Me.cmbChannelViz.TabIndex = 0
        Me.cmbChannelViz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'chkParticleReducer
        '
        Me.tblDataProcessing.SetColumnSpan(Me.chkParticleReducer, 2)
        Me.chkParticleReducer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkParticleReducer.Name = "chkParticleReducer"
        Me.chkParticleReducer.TabIndex = 1
        Me.chkParticleReducer.AutoSize = True
        Me.chkParticleReducer.Text = "Load at most this number of particles per file"
        Me.chkParticleReducer.UseVisualStyleBackColor = True
        '
        'lblParticleReducer
        '
        Me.lblParticleReducer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblParticleReducer.AutoSize = True
        Me.lblParticleReducer.Name = "lblParticleReducer"
        Me.lblParticleReducer.Text = "Number of particles:"
        '
        'nudParticleReducer
        '
        Me.nudParticleReducer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudParticleReducer.Name = "nudParticleReducer"
        Me.nudParticleReducer.TabIndex = 2
        Me.nudParticleReducer.DecimalPlaces = 0
        Me.nudParticleReducer.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudParticleReducer.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        '
        'chkOverrideCoreSpeed
        '
        Me.tblDataProcessing.SetColumnSpan(Me.chkOverrideCoreSpeed, 2)
        Me.chkOverrideCoreSpeed.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOverrideCoreSpeed.Name = "chkOverrideCoreSpeed"
        Me.chkOverrideCoreSpeed.TabIndex = 3
        Me.chkOverrideCoreSpeed.AutoSize = True
        Me.chkOverrideCoreSpeed.Text = "Override the sample core speed"
        Me.chkOverrideCoreSpeed.UseVisualStyleBackColor = True
        '
        'lblCoreSpeed
        '
        Me.lblCoreSpeed.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCoreSpeed.AutoSize = True
        Me.lblCoreSpeed.Name = "lblCoreSpeed"
        Me.lblCoreSpeed.Text = "Core speed (m/s):"
        '
        'nudCoreSpeed
        '
        Me.nudCoreSpeed.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCoreSpeed.Name = "nudCoreSpeed"
        Me.nudCoreSpeed.TabIndex = 4
        Me.nudCoreSpeed.DecimalPlaces = 2
        Me.nudCoreSpeed.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudCoreSpeed.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudCoreSpeed.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        '
        'chkOverrideBeamWidth
        '
        Me.tblDataProcessing.SetColumnSpan(Me.chkOverrideBeamWidth, 2)
        Me.chkOverrideBeamWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOverrideBeamWidth.Name = "chkOverrideBeamWidth"
        Me.chkOverrideBeamWidth.TabIndex = 5
        Me.chkOverrideBeamWidth.AutoSize = True
        Me.chkOverrideBeamWidth.Text = "Override the laser beam width"
        Me.chkOverrideBeamWidth.UseVisualStyleBackColor = True
        '
        'lblBeamWidth
        '
        Me.lblBeamWidth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblBeamWidth.AutoSize = True
        Me.lblBeamWidth.Name = "lblBeamWidth"
        Me.lblBeamWidth.Text = "Beam width (μm):"
        '
        'nudBeamWidth
        '
        Me.nudBeamWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudBeamWidth.Name = "nudBeamWidth"
        Me.nudBeamWidth.TabIndex = 6
        Me.nudBeamWidth.DecimalPlaces = 1
        Me.nudBeamWidth.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudBeamWidth.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudBeamWidth.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'chkSpikeFilter
        '
        Me.tblDataProcessing.SetColumnSpan(Me.chkSpikeFilter, 2)
        Me.chkSpikeFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSpikeFilter.Name = "chkSpikeFilter"
        Me.chkSpikeFilter.TabIndex = 7
        Me.chkSpikeFilter.AutoSize = True
        Me.chkSpikeFilter.Text = "Filter spikes from the images (Eawag)"
        Me.chkSpikeFilter.UseVisualStyleBackColor = True
        '
        'tpPlots
        '
        Me.tpPlots.Controls.Add(Me.pgPlots)
        Me.tpPlots.Location = New System.Drawing.Point(4, 22)
        Me.tpPlots.Name = "tpPlots"
        Me.tpPlots.Padding = New System.Windows.Forms.Padding(6)
        Me.tpPlots.Size = New System.Drawing.Size(476, 330)
        Me.tpPlots.TabIndex = 3
        Me.tpPlots.Text = "Cytograms"
        Me.tpPlots.UseVisualStyleBackColor = True
        '
        'pgPlots
        '
        Me.pgPlots.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgPlots.Location = New System.Drawing.Point(6, 6)
        Me.pgPlots.Name = "pgPlots"
        Me.pgPlots.Size = New System.Drawing.Size(464, 318)
        Me.pgPlots.TabIndex = 0
        '
        'tpParticleViewer
        '
        Me.tpParticleViewer.Controls.Add(Me.pgParticleViewer)
        Me.tpParticleViewer.Location = New System.Drawing.Point(4, 22)
        Me.tpParticleViewer.Name = "tpParticleViewer"
        Me.tpParticleViewer.Padding = New System.Windows.Forms.Padding(6)
        Me.tpParticleViewer.Size = New System.Drawing.Size(476, 330)
        Me.tpParticleViewer.TabIndex = 4
        Me.tpParticleViewer.Text = "Particle viewer"
        Me.tpParticleViewer.UseVisualStyleBackColor = True
        '
        'pgParticleViewer
        '
        Me.pgParticleViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgParticleViewer.Location = New System.Drawing.Point(6, 6)
        Me.pgParticleViewer.Name = "pgParticleViewer"
        Me.pgParticleViewer.Size = New System.Drawing.Size(464, 318)
        Me.pgParticleViewer.TabIndex = 0
        '
        'tpRemote
        '
        Me.tpRemote.Controls.Add(Me.tblRemote)
        Me.tpRemote.Location = New System.Drawing.Point(4, 22)
        Me.tpRemote.Name = "tpRemote"
        Me.tpRemote.Padding = New System.Windows.Forms.Padding(6)
        Me.tpRemote.Size = New System.Drawing.Size(476, 330)
        Me.tpRemote.TabIndex = 5
        Me.tpRemote.Text = "Remote server"
        Me.tpRemote.UseVisualStyleBackColor = True
        '
        'tblRemote
        '
        Me.tblRemote.ColumnCount = 2
        Me.tblRemote.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.tblRemote.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblRemote.Controls.Add(Me.lblRemoteMode, 0, 0)
        Me.tblRemote.Controls.Add(Me.cmbRemoteMode, 1, 0)
        Me.tblRemote.Controls.Add(Me.lblRemoteAddress, 0, 1)
        Me.tblRemote.Controls.Add(Me.txtRemoteAddress, 1, 1)
        Me.tblRemote.Controls.Add(Me.lblRemoteBandwidth, 0, 2)
        Me.tblRemote.Controls.Add(Me.nudRemoteBandwidth, 1, 2)
        Me.tblRemote.Controls.Add(Me.lblRemoteUser, 0, 3)
        Me.tblRemote.Controls.Add(Me.txtRemoteUser, 1, 3)
        Me.tblRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblRemote.Location = New System.Drawing.Point(6, 6)
        Me.tblRemote.Name = "tblRemote"
        Me.tblRemote.RowCount = 5
        Me.tblRemote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblRemote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblRemote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblRemote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblRemote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblRemote.Size = New System.Drawing.Size(464, 318)
        Me.tblRemote.TabIndex = 0
        '
        'lblRemoteMode
        '
        Me.lblRemoteMode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRemoteMode.AutoSize = True
        Me.lblRemoteMode.Name = "lblRemoteMode"
        Me.lblRemoteMode.Text = "Mode:"
        '
        'cmbRemoteMode
        '
        Me.cmbRemoteMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRemoteMode.Name = "cmbRemoteMode"
        Me.cmbRemoteMode.TabIndex = 0
        Me.cmbRemoteMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblRemoteAddress
        '
        Me.lblRemoteAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRemoteAddress.AutoSize = True
        Me.lblRemoteAddress.Name = "lblRemoteAddress"
        Me.lblRemoteAddress.Text = "Server address:"
        '
        'txtRemoteAddress
        '
        Me.txtRemoteAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemoteAddress.Name = "txtRemoteAddress"
        Me.txtRemoteAddress.TabIndex = 1
        '
        'lblRemoteBandwidth
        '
        Me.lblRemoteBandwidth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRemoteBandwidth.AutoSize = True
        Me.lblRemoteBandwidth.Name = "lblRemoteBandwidth"
        Me.lblRemoteBandwidth.Text = "Bandwidth:"
        '
        'nudRemoteBandwidth
        '
        Me.nudRemoteBandwidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudRemoteBandwidth.Name = "nudRemoteBandwidth"
        Me.nudRemoteBandwidth.TabIndex = 2
        Me.nudRemoteBandwidth.DecimalPlaces = 0
        Me.nudRemoteBandwidth.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudRemoteBandwidth.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        '
        'lblRemoteUser
        '
        Me.lblRemoteUser.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRemoteUser.AutoSize = True
        Me.lblRemoteUser.Name = "lblRemoteUser"
        Me.lblRemoteUser.Text = "User name:"
        '
        'txtRemoteUser
        '
        Me.txtRemoteUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemoteUser.Name = "txtRemoteUser"
        Me.txtRemoteUser.TabIndex = 3
        '
        'tpReset
        '
        Me.tpReset.Controls.Add(Me.tblReset)
        Me.tpReset.Location = New System.Drawing.Point(4, 22)
        Me.tpReset.Name = "tpReset"
        Me.tpReset.Padding = New System.Windows.Forms.Padding(6)
        Me.tpReset.Size = New System.Drawing.Size(476, 330)
        Me.tpReset.TabIndex = 6
        Me.tpReset.Text = "Reset"
        Me.tpReset.UseVisualStyleBackColor = True
        '
        'tblReset
        '
        Me.tblReset.ColumnCount = 2
        Me.tblReset.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.tblReset.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblReset.Controls.Add(Me.chkResetLayout, 0, 0)
        Me.tblReset.Controls.Add(Me.chkResetSettings, 0, 1)
        Me.tblReset.Controls.Add(Me.chkResetDBColumns, 0, 2)
        Me.tblReset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblReset.Location = New System.Drawing.Point(6, 6)
        Me.tblReset.Name = "tblReset"
        Me.tblReset.RowCount = 4
        Me.tblReset.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblReset.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblReset.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblReset.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblReset.Size = New System.Drawing.Size(464, 318)
        Me.tblReset.TabIndex = 0
        '
        'chkResetLayout
        '
        Me.tblReset.SetColumnSpan(Me.chkResetLayout, 2)
        Me.chkResetLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkResetLayout.Name = "chkResetLayout"
        Me.chkResetLayout.TabIndex = 0
        Me.chkResetLayout.AutoSize = True
        Me.chkResetLayout.Text = "Reset the window layout of the workspace"
        Me.chkResetLayout.UseVisualStyleBackColor = True
        '
        'chkResetSettings
        '
        Me.tblReset.SetColumnSpan(Me.chkResetSettings, 2)
        Me.chkResetSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkResetSettings.Name = "chkResetSettings"
        Me.chkResetSettings.TabIndex = 1
        Me.chkResetSettings.AutoSize = True
        Me.chkResetSettings.Text = "Reset all settings to their defaults"
        Me.chkResetSettings.UseVisualStyleBackColor = True
        '
        'chkResetDBColumns
        '
        Me.tblReset.SetColumnSpan(Me.chkResetDBColumns, 2)
        Me.chkResetDBColumns.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkResetDBColumns.Name = "chkResetDBColumns"
        Me.chkResetDBColumns.TabIndex = 2
        Me.chkResetDBColumns.AutoSize = True
        Me.chkResetDBColumns.Text = "Reset the columns of the database view"
        Me.chkResetDBColumns.UseVisualStyleBackColor = True
        '
        'tblButtons
        '
        Me.tblButtons.ColumnCount = 3
        Me.tblButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tblButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tblButtons.Controls.Add(Me.btnOK, 1, 0)
        Me.tblButtons.Controls.Add(Me.btnCancel, 2, 0)
        Me.tblButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tblButtons.Location = New System.Drawing.Point(0, 356)
        Me.tblButtons.Name = "tblButtons"
        Me.tblButtons.RowCount = 1
        Me.tblButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblButtons.Size = New System.Drawing.Size(484, 31)
        Me.tblButtons.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgPreferences
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(484, 387)
        Me.Controls.Add(Me.tabPages)
        Me.Controls.Add(Me.tblButtons)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(420, 360)
        Me.Name = "dlgPreferences"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.tabPages.ResumeLayout(False)
        Me.tblButtons.ResumeLayout(False)
        CType(Me.nudRemoteBandwidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBeamWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCoreSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudParticleReducer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxParallelExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpFileHandling.ResumeLayout(False)
        Me.tblFileHandling.ResumeLayout(False)
        Me.tblFileHandling.PerformLayout()
        Me.tpFolders.ResumeLayout(False)
        Me.tblFolderButtons.ResumeLayout(False)
        Me.tpDataProcessing.ResumeLayout(False)
        Me.tblDataProcessing.ResumeLayout(False)
        Me.tblDataProcessing.PerformLayout()
        Me.tpPlots.ResumeLayout(False)
        Me.tpParticleViewer.ResumeLayout(False)
        Me.tpRemote.ResumeLayout(False)
        Me.tblRemote.ResumeLayout(False)
        Me.tblRemote.PerformLayout()
        Me.tpReset.ResumeLayout(False)
        Me.tblReset.ResumeLayout(False)
        Me.tblReset.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabPages As System.Windows.Forms.TabControl
    Friend WithEvents tblButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tpFileHandling As System.Windows.Forms.TabPage
    Friend WithEvents tblFileHandling As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStartupFiles As System.Windows.Forms.Label
    Friend WithEvents cmbStartupFiles As System.Windows.Forms.ComboBox
    Friend WithEvents chkSingleFileOpen As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaxParallelExport As System.Windows.Forms.Label
    Friend WithEvents nudMaxParallelExport As System.Windows.Forms.NumericUpDown
    Friend WithEvents tpFolders As System.Windows.Forms.TabPage
    Friend WithEvents ctrlFolders As SolraVik.GUI.DBFolderListUserControl
    Friend WithEvents tblFolderButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnAddFolder As System.Windows.Forms.Button
    Friend WithEvents btnDefaultFolders As System.Windows.Forms.Button
    Friend WithEvents tpDataProcessing As System.Windows.Forms.TabPage
    Friend WithEvents tblDataProcessing As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblChannelViz As System.Windows.Forms.Label
    Friend WithEvents cmbChannelViz As System.Windows.Forms.ComboBox
    Friend WithEvents chkParticleReducer As System.Windows.Forms.CheckBox
    Friend WithEvents lblParticleReducer As System.Windows.Forms.Label
    Friend WithEvents nudParticleReducer As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkOverrideCoreSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents lblCoreSpeed As System.Windows.Forms.Label
    Friend WithEvents nudCoreSpeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkOverrideBeamWidth As System.Windows.Forms.CheckBox
    Friend WithEvents lblBeamWidth As System.Windows.Forms.Label
    Friend WithEvents nudBeamWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSpikeFilter As System.Windows.Forms.CheckBox
    Friend WithEvents tpPlots As System.Windows.Forms.TabPage
    Friend WithEvents pgPlots As System.Windows.Forms.PropertyGrid
    Friend WithEvents tpParticleViewer As System.Windows.Forms.TabPage
    Friend WithEvents pgParticleViewer As System.Windows.Forms.PropertyGrid
    Friend WithEvents tpRemote As System.Windows.Forms.TabPage
    Friend WithEvents tblRemote As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblRemoteMode As System.Windows.Forms.Label
    Friend WithEvents cmbRemoteMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblRemoteAddress As System.Windows.Forms.Label
    Friend WithEvents txtRemoteAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblRemoteBandwidth As System.Windows.Forms.Label
    Friend WithEvents nudRemoteBandwidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRemoteUser As System.Windows.Forms.Label
    Friend WithEvents txtRemoteUser As System.Windows.Forms.TextBox
    Friend WithEvents tpReset As System.Windows.Forms.TabPage
    Friend WithEvents tblReset As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkResetLayout As System.Windows.Forms.CheckBox
    Friend WithEvents chkResetSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkResetDBColumns As System.Windows.Forms.CheckBox
End Class
