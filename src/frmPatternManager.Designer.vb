<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPatternManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPatternManager))
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lvLocal = New System.Windows.Forms.ListView
        Me.chLocalFilename = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chLocalSize = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chLocalDescription = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chLocalBandwidth = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chLocalRMS = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chLocalDate = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chLocalType = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chPatternName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.lblLocal = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.chkXY = New System.Windows.Forms.CheckBox
        Me.bttnImport = New System.Windows.Forms.Button
        Me.bttnCopy = New System.Windows.Forms.Button
        Me.bttnDelete = New System.Windows.Forms.Button
        Me.bttnFolder = New System.Windows.Forms.Button
        Me.bttnEditHeader = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.lblLoading = New System.Windows.Forms.Label
        Me.lvRemote = New System.Windows.Forms.ListView
        Me.chRemotePattern = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chRemoteSize = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chRemoteLocation = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.lblRemote = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bttnClear = New System.Windows.Forms.Button
        Me.bttnConnect = New System.Windows.Forms.Button
        Me.bttnCopy2PC = New System.Windows.Forms.Button
        Me.bttnRemoteDelete = New System.Windows.Forms.Button
        Me.bttnLoad = New System.Windows.Forms.Button
        Me.bttnPlay = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.radioEthernet = New System.Windows.Forms.RadioButton
        Me.txtIPAddress = New System.Windows.Forms.TextBox
        Me.radioUSB = New System.Windows.Forms.RadioButton
        Me.pnlGraph = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblRange = New System.Windows.Forms.Label
        Me.scrlSlide = New System.Windows.Forms.HScrollBar
        Me.lblZoom = New System.Windows.Forms.Label
        Me.scrlZoom = New System.Windows.Forms.HScrollBar
        Me.ListView3 = New System.Windows.Forms.ListView
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(2, 2)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer1)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.Black
        Me.SplitContainer2.Panel2.Controls.Add(Me.pnlGraph)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel4)
        Me.SplitContainer2.Size = New System.Drawing.Size(1028, 861)
        Me.SplitContainer2.SplitterDistance = 504
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 2)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1024, 500)
        Me.SplitContainer1.SplitterDistance = 665
        Me.SplitContainer1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel1.Size = New System.Drawing.Size(661, 496)
        Me.Panel1.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lvLocal)
        Me.Panel5.Controls.Add(Me.lblLocal)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(2, 2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(653, 453)
        Me.Panel5.TabIndex = 0
        '
        'lvLocal
        '
        Me.lvLocal.AllowColumnReorder = True
        Me.lvLocal.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chLocalFilename, Me.chLocalSize, Me.chLocalDescription, Me.chLocalBandwidth, Me.chLocalRMS, Me.chLocalDate, Me.chLocalType, Me.chPatternName})
        Me.lvLocal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvLocal.FullRowSelect = True
        Me.lvLocal.HideSelection = False
        Me.lvLocal.Location = New System.Drawing.Point(0, 17)
        Me.lvLocal.Name = "lvLocal"
        Me.lvLocal.Size = New System.Drawing.Size(653, 436)
        Me.lvLocal.TabIndex = 1
        Me.lvLocal.UseCompatibleStateImageBehavior = False
        Me.lvLocal.View = System.Windows.Forms.View.Details
        '
        'chLocalFilename
        '
        Me.chLocalFilename.Text = "Filename"
        Me.chLocalFilename.Width = 140
        '
        'chLocalSize
        '
        Me.chLocalSize.Text = "Size"
        Me.chLocalSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chLocalSize.Width = 68
        '
        'chLocalDescription
        '
        Me.chLocalDescription.Text = "Description"
        Me.chLocalDescription.Width = 160
        '
        'chLocalBandwidth
        '
        Me.chLocalBandwidth.Text = "Bandwidth"
        Me.chLocalBandwidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chLocalBandwidth.Width = 90
        '
        'chLocalRMS
        '
        Me.chLocalRMS.Text = "Amplitude"
        Me.chLocalRMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chLocalRMS.Width = 68
        '
        'chLocalDate
        '
        Me.chLocalDate.Text = "Date"
        Me.chLocalDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chLocalDate.Width = 80
        '
        'chLocalType
        '
        Me.chLocalType.Text = "Type"
        Me.chLocalType.Width = 120
        '
        'chPatternName
        '
        Me.chPatternName.Text = "Pattern Name"
        Me.chPatternName.Width = 140
        '
        'lblLocal
        '
        Me.lblLocal.BackColor = System.Drawing.Color.Black
        Me.lblLocal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLocal.ForeColor = System.Drawing.Color.White
        Me.lblLocal.Location = New System.Drawing.Point(0, 0)
        Me.lblLocal.Name = "lblLocal"
        Me.lblLocal.Size = New System.Drawing.Size(653, 17)
        Me.lblLocal.TabIndex = 0
        Me.lblLocal.Text = "Local Patterns"
        Me.lblLocal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.chkXY)
        Me.Panel6.Controls.Add(Me.bttnImport)
        Me.Panel6.Controls.Add(Me.bttnCopy)
        Me.Panel6.Controls.Add(Me.bttnDelete)
        Me.Panel6.Controls.Add(Me.bttnFolder)
        Me.Panel6.Controls.Add(Me.bttnEditHeader)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(2, 455)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(653, 35)
        Me.Panel6.TabIndex = 0
        '
        'chkXY
        '
        Me.chkXY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkXY.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkXY.Checked = True
        Me.chkXY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkXY.Image = CType(resources.GetObject("chkXY.Image"), System.Drawing.Image)
        Me.chkXY.Location = New System.Drawing.Point(626, 3)
        Me.chkXY.Name = "chkXY"
        Me.chkXY.Size = New System.Drawing.Size(24, 25)
        Me.chkXY.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.chkXY, "Toggle Graph mode.")
        Me.chkXY.UseVisualStyleBackColor = True
        '
        'bttnImport
        '
        Me.bttnImport.Location = New System.Drawing.Point(68, 3)
        Me.bttnImport.Name = "bttnImport"
        Me.bttnImport.Size = New System.Drawing.Size(62, 25)
        Me.bttnImport.TabIndex = 1
        Me.bttnImport.TabStop = False
        Me.bttnImport.Text = "Import"
        Me.ToolTip1.SetToolTip(Me.bttnImport, "Import a pattern file from either an ASCII or MATLAB file.")
        Me.bttnImport.UseVisualStyleBackColor = True
        '
        'bttnCopy
        '
        Me.bttnCopy.Enabled = False
        Me.bttnCopy.Location = New System.Drawing.Point(282, 3)
        Me.bttnCopy.Name = "bttnCopy"
        Me.bttnCopy.Size = New System.Drawing.Size(77, 25)
        Me.bttnCopy.TabIndex = 2
        Me.bttnCopy.TabStop = False
        Me.bttnCopy.Text = "Download"
        Me.ToolTip1.SetToolTip(Me.bttnCopy, "Copy the selected file to a connected unit.")
        Me.bttnCopy.UseVisualStyleBackColor = True
        '
        'bttnDelete
        '
        Me.bttnDelete.Enabled = False
        Me.bttnDelete.Location = New System.Drawing.Point(198, 3)
        Me.bttnDelete.Name = "bttnDelete"
        Me.bttnDelete.Size = New System.Drawing.Size(62, 25)
        Me.bttnDelete.TabIndex = 4
        Me.bttnDelete.TabStop = False
        Me.bttnDelete.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.bttnDelete, "Delete the selected file PC hard drive.")
        Me.bttnDelete.UseVisualStyleBackColor = True
        '
        'bttnFolder
        '
        Me.bttnFolder.Location = New System.Drawing.Point(3, 3)
        Me.bttnFolder.Name = "bttnFolder"
        Me.bttnFolder.Size = New System.Drawing.Size(62, 25)
        Me.bttnFolder.TabIndex = 0
        Me.bttnFolder.TabStop = False
        Me.bttnFolder.Text = "Folder"
        Me.ToolTip1.SetToolTip(Me.bttnFolder, "Set the local folder where your Pattern files are stored.")
        Me.bttnFolder.UseVisualStyleBackColor = True
        '
        'bttnEditHeader
        '
        Me.bttnEditHeader.Enabled = False
        Me.bttnEditHeader.Location = New System.Drawing.Point(133, 3)
        Me.bttnEditHeader.Name = "bttnEditHeader"
        Me.bttnEditHeader.Size = New System.Drawing.Size(62, 25)
        Me.bttnEditHeader.TabIndex = 3
        Me.bttnEditHeader.TabStop = False
        Me.bttnEditHeader.Text = "Edit"
        Me.ToolTip1.SetToolTip(Me.bttnEditHeader, "Edit the selected file header.")
        Me.bttnEditHeader.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Panel7)
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(2, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel3.Size = New System.Drawing.Size(351, 496)
        Me.Panel3.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.lblLoading)
        Me.Panel7.Controls.Add(Me.lvRemote)
        Me.Panel7.Controls.Add(Me.lblRemote)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(2, 2)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(343, 434)
        Me.Panel7.TabIndex = 8
        '
        'lblLoading
        '
        Me.lblLoading.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLoading.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.Location = New System.Drawing.Point(16, 123)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(310, 30)
        Me.lblLoading.TabIndex = 2
        Me.lblLoading.Text = "Reading remote file list ..."
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLoading.Visible = False
        '
        'lvRemote
        '
        Me.lvRemote.AllowColumnReorder = True
        Me.lvRemote.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chRemotePattern, Me.chRemoteSize, Me.chRemoteLocation})
        Me.lvRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvRemote.FullRowSelect = True
        Me.lvRemote.Location = New System.Drawing.Point(0, 17)
        Me.lvRemote.Name = "lvRemote"
        Me.lvRemote.Size = New System.Drawing.Size(343, 417)
        Me.lvRemote.TabIndex = 1
        Me.lvRemote.UseCompatibleStateImageBehavior = False
        Me.lvRemote.View = System.Windows.Forms.View.Details
        '
        'chRemotePattern
        '
        Me.chRemotePattern.Text = "Pattern"
        Me.chRemotePattern.Width = 140
        '
        'chRemoteSize
        '
        Me.chRemoteSize.Text = "Size"
        Me.chRemoteSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chRemoteSize.Width = 68
        '
        'chRemoteLocation
        '
        Me.chRemoteLocation.Text = "Location"
        Me.chRemoteLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chRemoteLocation.Width = 100
        '
        'lblRemote
        '
        Me.lblRemote.BackColor = System.Drawing.Color.Black
        Me.lblRemote.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRemote.ForeColor = System.Drawing.Color.White
        Me.lblRemote.Location = New System.Drawing.Point(0, 0)
        Me.lblRemote.Name = "lblRemote"
        Me.lblRemote.Size = New System.Drawing.Size(343, 17)
        Me.lblRemote.TabIndex = 0
        Me.lblRemote.Text = "Remote Pattern List"
        Me.lblRemote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.bttnClear)
        Me.Panel2.Controls.Add(Me.bttnConnect)
        Me.Panel2.Controls.Add(Me.bttnCopy2PC)
        Me.Panel2.Controls.Add(Me.bttnRemoteDelete)
        Me.Panel2.Controls.Add(Me.bttnLoad)
        Me.Panel2.Controls.Add(Me.bttnPlay)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(2, 436)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(343, 54)
        Me.Panel2.TabIndex = 0
        '
        'bttnClear
        '
        Me.bttnClear.Enabled = False
        Me.bttnClear.Location = New System.Drawing.Point(133, 29)
        Me.bttnClear.Name = "bttnClear"
        Me.bttnClear.Size = New System.Drawing.Size(62, 23)
        Me.bttnClear.TabIndex = 4
        Me.bttnClear.TabStop = False
        Me.bttnClear.Text = "Clear"
        Me.ToolTip1.SetToolTip(Me.bttnClear, "Remove the selected Pattern from active memory.")
        Me.bttnClear.UseVisualStyleBackColor = True
        Me.bttnClear.Visible = False
        '
        'bttnConnect
        '
        Me.bttnConnect.Location = New System.Drawing.Point(3, 4)
        Me.bttnConnect.Name = "bttnConnect"
        Me.bttnConnect.Size = New System.Drawing.Size(62, 25)
        Me.bttnConnect.TabIndex = 5
        Me.bttnConnect.TabStop = False
        Me.bttnConnect.Text = "Refresh"
        Me.ToolTip1.SetToolTip(Me.bttnConnect, "Refresh remote Pattern list")
        Me.bttnConnect.UseVisualStyleBackColor = True
        '
        'bttnCopy2PC
        '
        Me.bttnCopy2PC.Enabled = False
        Me.bttnCopy2PC.Location = New System.Drawing.Point(68, 4)
        Me.bttnCopy2PC.Name = "bttnCopy2PC"
        Me.bttnCopy2PC.Size = New System.Drawing.Size(62, 26)
        Me.bttnCopy2PC.TabIndex = 0
        Me.bttnCopy2PC.TabStop = False
        Me.bttnCopy2PC.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.bttnCopy2PC, "Copy the selected Pattern file to your PC")
        Me.bttnCopy2PC.UseVisualStyleBackColor = True
        '
        'bttnRemoteDelete
        '
        Me.bttnRemoteDelete.Enabled = False
        Me.bttnRemoteDelete.Location = New System.Drawing.Point(133, 4)
        Me.bttnRemoteDelete.Name = "bttnRemoteDelete"
        Me.bttnRemoteDelete.Size = New System.Drawing.Size(62, 26)
        Me.bttnRemoteDelete.TabIndex = 2
        Me.bttnRemoteDelete.TabStop = False
        Me.bttnRemoteDelete.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.bttnRemoteDelete, "Delete the select Pattern file from the instrument memory.")
        Me.bttnRemoteDelete.UseVisualStyleBackColor = True
        '
        'bttnLoad
        '
        Me.bttnLoad.Enabled = False
        Me.bttnLoad.Location = New System.Drawing.Point(3, 29)
        Me.bttnLoad.Name = "bttnLoad"
        Me.bttnLoad.Size = New System.Drawing.Size(62, 23)
        Me.bttnLoad.TabIndex = 1
        Me.bttnLoad.TabStop = False
        Me.bttnLoad.Text = "Activate"
        Me.ToolTip1.SetToolTip(Me.bttnLoad, "Activate the selected Pattern file for Playing.")
        Me.bttnLoad.UseVisualStyleBackColor = True
        Me.bttnLoad.Visible = False
        '
        'bttnPlay
        '
        Me.bttnPlay.Enabled = False
        Me.bttnPlay.Location = New System.Drawing.Point(68, 29)
        Me.bttnPlay.Name = "bttnPlay"
        Me.bttnPlay.Size = New System.Drawing.Size(62, 23)
        Me.bttnPlay.TabIndex = 3
        Me.bttnPlay.TabStop = False
        Me.bttnPlay.Text = "Play"
        Me.ToolTip1.SetToolTip(Me.bttnPlay, "Play the selected Pattern on the unit.")
        Me.bttnPlay.UseVisualStyleBackColor = True
        Me.bttnPlay.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.radioEthernet)
        Me.GroupBox1.Controls.Add(Me.txtIPAddress)
        Me.GroupBox1.Controls.Add(Me.radioUSB)
        Me.GroupBox1.Location = New System.Drawing.Point(201, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(137, 52)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "IP:"
        '
        'radioEthernet
        '
        Me.radioEthernet.AutoSize = True
        Me.radioEthernet.Location = New System.Drawing.Point(66, 8)
        Me.radioEthernet.Name = "radioEthernet"
        Me.radioEthernet.Size = New System.Drawing.Size(65, 17)
        Me.radioEthernet.TabIndex = 7
        Me.radioEthernet.TabStop = True
        Me.radioEthernet.Text = "Ethernet"
        Me.ToolTip1.SetToolTip(Me.radioEthernet, "Set Ethernet as preferred connection protocol.")
        Me.radioEthernet.UseVisualStyleBackColor = True
        '
        'txtIPAddress
        '
        Me.txtIPAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIPAddress.Location = New System.Drawing.Point(30, 30)
        Me.txtIPAddress.MaxLength = 15
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(98, 20)
        Me.txtIPAddress.TabIndex = 8
        Me.txtIPAddress.Text = "203.0.113.222"
        Me.txtIPAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtIPAddress, "Enter the IP address of the remote instrument.")
        Me.txtIPAddress.WordWrap = False
        '
        'radioUSB
        '
        Me.radioUSB.AutoSize = True
        Me.radioUSB.Location = New System.Drawing.Point(9, 8)
        Me.radioUSB.Name = "radioUSB"
        Me.radioUSB.Size = New System.Drawing.Size(47, 17)
        Me.radioUSB.TabIndex = 6
        Me.radioUSB.TabStop = True
        Me.radioUSB.Text = "USB"
        Me.ToolTip1.SetToolTip(Me.radioUSB, "Set USB as preferred connection protocol.")
        Me.radioUSB.UseVisualStyleBackColor = True
        '
        'pnlGraph
        '
        Me.pnlGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGraph.Location = New System.Drawing.Point(0, 0)
        Me.pnlGraph.Name = "pnlGraph"
        Me.pnlGraph.Size = New System.Drawing.Size(1028, 331)
        Me.pnlGraph.TabIndex = 0
        Me.pnlGraph.TabStop = True
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Control
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblRange)
        Me.Panel4.Controls.Add(Me.scrlSlide)
        Me.Panel4.Controls.Add(Me.lblZoom)
        Me.Panel4.Controls.Add(Me.scrlZoom)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 331)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel4.Size = New System.Drawing.Size(1028, 22)
        Me.Panel4.TabIndex = 0
        '
        'lblRange
        '
        Me.lblRange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRange.Location = New System.Drawing.Point(819, 2)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(205, 16)
        Me.lblRange.TabIndex = 3
        Me.lblRange.Text = "0 ms - 13 ms"
        Me.lblRange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scrlSlide
        '
        Me.scrlSlide.Dock = System.Windows.Forms.DockStyle.Left
        Me.scrlSlide.LargeChange = 1
        Me.scrlSlide.Location = New System.Drawing.Point(319, 2)
        Me.scrlSlide.Name = "scrlSlide"
        Me.scrlSlide.Size = New System.Drawing.Size(500, 16)
        Me.scrlSlide.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.scrlSlide, "Pan selected trace (Trace must be zoomed in order to pan)")
        '
        'lblZoom
        '
        Me.lblZoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblZoom.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblZoom.Location = New System.Drawing.Point(227, 2)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(92, 16)
        Me.lblZoom.TabIndex = 1
        Me.lblZoom.Text = "13 ms"
        Me.lblZoom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scrlZoom
        '
        Me.scrlZoom.Dock = System.Windows.Forms.DockStyle.Left
        Me.scrlZoom.LargeChange = 1
        Me.scrlZoom.Location = New System.Drawing.Point(2, 2)
        Me.scrlZoom.Name = "scrlZoom"
        Me.scrlZoom.Size = New System.Drawing.Size(225, 16)
        Me.scrlZoom.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.scrlZoom, "Zoom selected trace")
        Me.scrlZoom.Value = 100
        '
        'ListView3
        '
        Me.ListView3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView3.Location = New System.Drawing.Point(2, 15)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(318, 266)
        Me.ListView3.TabIndex = 0
        Me.ListView3.UseCompatibleStateImageBehavior = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(2, 2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(318, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Local Pattern Archive"
        '
        'TextBox3
        '
        Me.TextBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox3.Location = New System.Drawing.Point(2, 2)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox3.Size = New System.Drawing.Size(318, 125)
        Me.TextBox3.TabIndex = 0
        '
        'frmPatternManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1032, 865)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPatternManager"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Text = "MST - Pattern Converter"
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lvRemote As System.Windows.Forms.ListView
    Friend WithEvents chRemotePattern As System.Windows.Forms.ColumnHeader
    Friend WithEvents chRemoteSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents chRemoteLocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblRemote As System.Windows.Forms.Label
    Friend WithEvents bttnFolder As System.Windows.Forms.Button
    Friend WithEvents lvLocal As System.Windows.Forms.ListView
    Friend WithEvents chLocalFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLocalSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLocalType As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLocal As System.Windows.Forms.Label
    Friend WithEvents bttnDelete As System.Windows.Forms.Button
    Friend WithEvents bttnPlay As System.Windows.Forms.Button
    Friend WithEvents bttnLoad As System.Windows.Forms.Button
    Friend WithEvents bttnCopy As System.Windows.Forms.Button
    Friend WithEvents bttnImport As System.Windows.Forms.Button
    Friend WithEvents bttnEditHeader As System.Windows.Forms.Button
    Friend WithEvents scrlSlide As System.Windows.Forms.HScrollBar
    Friend WithEvents scrlZoom As System.Windows.Forms.HScrollBar
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents pnlGraph As System.Windows.Forms.Panel
    Friend WithEvents bttnConnect As System.Windows.Forms.Button
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents chLocalDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLocalBandwidth As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLocalRMS As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLocalDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPatternName As System.Windows.Forms.ColumnHeader
    Friend WithEvents bttnClear As System.Windows.Forms.Button
    Friend WithEvents bttnRemoteDelete As System.Windows.Forms.Button
    Friend WithEvents bttnCopy2PC As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents radioEthernet As System.Windows.Forms.RadioButton
    Friend WithEvents radioUSB As System.Windows.Forms.RadioButton
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkXY As System.Windows.Forms.CheckBox

End Class
