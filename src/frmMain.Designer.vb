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
        Me.grpSource = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSrcServer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSrcData = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtSrcFiles = New System.Windows.Forms.TextBox()
        Me.btnSrcBrowse = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtDataFile = New System.Windows.Forms.TextBox()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSrcImages = New System.Windows.Forms.TextBox()
        Me.btnImageBrowse = New System.Windows.Forms.Button()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.btnLog = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grpDest = New System.Windows.Forms.GroupBox()
        Me.txtSharedServer = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtStartDoc = New System.Windows.Forms.TextBox()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtDestDatabase = New System.Windows.Forms.TextBox()
        Me.txtDestSql = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboDepartments = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.linkSaveSettings = New System.Windows.Forms.LinkLabel()
        Me.grpAreas = New System.Windows.Forms.GroupBox()
        Me.chkImages = New System.Windows.Forms.CheckBox()
        Me.chkML = New System.Windows.Forms.CheckBox()
        Me.chkERText = New System.Windows.Forms.CheckBox()
        Me.chkRelated = New System.Windows.Forms.CheckBox()
        Me.chkRedactions = New System.Windows.Forms.CheckBox()
        Me.chkNames = New System.Windows.Forms.CheckBox()
        Me.chkLegal = New System.Windows.Forms.CheckBox()
        Me.chkDocs = New System.Windows.Forms.CheckBox()
        Me.chkMapData = New System.Windows.Forms.CheckBox()
        Me.chkSubdiv = New System.Windows.Forms.CheckBox()
        Me.chkInst = New System.Windows.Forms.CheckBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.chkSearch = New System.Windows.Forms.CheckBox()
        Me.gbImageOptions = New System.Windows.Forms.GroupBox()
        Me.radMove = New System.Windows.Forms.RadioButton()
        Me.radCopySkip = New System.Windows.Forms.RadioButton()
        Me.radCopy = New System.Windows.Forms.RadioButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveServerSettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BalancingReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocCountReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarriageLicenseReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TitlesReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckDestinationToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckSharedConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewConversionLogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveServerSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckDestinationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewConversionLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dlgFile = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.grpSource.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.grpDest.SuspendLayout()
        Me.grpAreas.SuspendLayout()
        Me.gbImageOptions.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSource
        '
        Me.grpSource.Controls.Add(Me.FlowLayoutPanel1)
        Me.grpSource.Location = New System.Drawing.Point(6, 7)
        Me.grpSource.Name = "grpSource"
        Me.grpSource.Size = New System.Drawing.Size(519, 233)
        Me.grpSource.TabIndex = 0
        Me.grpSource.TabStop = False
        Me.grpSource.Text = "Source"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Label8)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtSrcServer)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label1)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtSrcData)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label9)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtSrcFiles)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnSrcBrowse)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label11)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtDataFile)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnFile)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label6)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtSrcImages)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnImageBrowse)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(6, 19)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(499, 204)
        Me.FlowLayoutPanel1.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Server or Path:"
        '
        'txtSrcServer
        '
        Me.txtSrcServer.Location = New System.Drawing.Point(3, 16)
        Me.txtSrcServer.Name = "txtSrcServer"
        Me.txtSrcServer.Size = New System.Drawing.Size(492, 20)
        Me.txtSrcServer.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Database:"
        '
        'txtSrcData
        '
        Me.txtSrcData.Location = New System.Drawing.Point(3, 55)
        Me.txtSrcData.Name = "txtSrcData"
        Me.txtSrcData.Size = New System.Drawing.Size(492, 20)
        Me.txtSrcData.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Data File Location:"
        '
        'txtSrcFiles
        '
        Me.txtSrcFiles.Location = New System.Drawing.Point(3, 94)
        Me.txtSrcFiles.Name = "txtSrcFiles"
        Me.txtSrcFiles.Size = New System.Drawing.Size(447, 20)
        Me.txtSrcFiles.TabIndex = 12
        '
        'btnSrcBrowse
        '
        Me.btnSrcBrowse.Location = New System.Drawing.Point(456, 94)
        Me.btnSrcBrowse.Name = "btnSrcBrowse"
        Me.btnSrcBrowse.Size = New System.Drawing.Size(32, 20)
        Me.btnSrcBrowse.TabIndex = 2
        Me.btnSrcBrowse.Text = "..."
        Me.btnSrcBrowse.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 117)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Data File Name:"
        '
        'txtDataFile
        '
        Me.txtDataFile.Location = New System.Drawing.Point(3, 133)
        Me.txtDataFile.Name = "txtDataFile"
        Me.txtDataFile.Size = New System.Drawing.Size(447, 20)
        Me.txtDataFile.TabIndex = 14
        '
        'btnFile
        '
        Me.btnFile.Location = New System.Drawing.Point(456, 133)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(32, 20)
        Me.btnFile.TabIndex = 15
        Me.btnFile.Text = "..."
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Image Location:"
        '
        'txtSrcImages
        '
        Me.txtSrcImages.Location = New System.Drawing.Point(3, 172)
        Me.txtSrcImages.Name = "txtSrcImages"
        Me.txtSrcImages.Size = New System.Drawing.Size(447, 20)
        Me.txtSrcImages.TabIndex = 7
        '
        'btnImageBrowse
        '
        Me.btnImageBrowse.Location = New System.Drawing.Point(456, 172)
        Me.btnImageBrowse.Name = "btnImageBrowse"
        Me.btnImageBrowse.Size = New System.Drawing.Size(32, 20)
        Me.btnImageBrowse.TabIndex = 8
        Me.btnImageBrowse.Text = "..."
        Me.btnImageBrowse.UseVisualStyleBackColor = True
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(9, 154)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(447, 20)
        Me.txtLog.TabIndex = 4
        '
        'btnLog
        '
        Me.btnLog.Location = New System.Drawing.Point(462, 154)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(32, 20)
        Me.btnLog.TabIndex = 5
        Me.btnLog.Text = "..."
        Me.btnLog.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 138)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Log File"
        '
        'grpDest
        '
        Me.grpDest.Controls.Add(Me.btnLog)
        Me.grpDest.Controls.Add(Me.txtLog)
        Me.grpDest.Controls.Add(Me.Label2)
        Me.grpDest.Controls.Add(Me.txtSharedServer)
        Me.grpDest.Controls.Add(Me.Label12)
        Me.grpDest.Controls.Add(Me.txtStartDoc)
        Me.grpDest.Controls.Add(Me.txtDate)
        Me.grpDest.Controls.Add(Me.Label7)
        Me.grpDest.Controls.Add(Me.Label10)
        Me.grpDest.Controls.Add(Me.txtDestDatabase)
        Me.grpDest.Controls.Add(Me.txtDestSql)
        Me.grpDest.Controls.Add(Me.Label4)
        Me.grpDest.Controls.Add(Me.cboDepartments)
        Me.grpDest.Controls.Add(Me.Label3)
        Me.grpDest.Controls.Add(Me.Label5)
        Me.grpDest.Location = New System.Drawing.Point(6, 6)
        Me.grpDest.Name = "grpDest"
        Me.grpDest.Size = New System.Drawing.Size(510, 202)
        Me.grpDest.TabIndex = 1
        Me.grpDest.TabStop = False
        Me.grpDest.Text = "Destination"
        '
        'txtSharedServer
        '
        Me.txtSharedServer.Location = New System.Drawing.Point(9, 115)
        Me.txtSharedServer.Name = "txtSharedServer"
        Me.txtSharedServer.Size = New System.Drawing.Size(257, 20)
        Me.txtSharedServer.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 99)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(135, 13)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Shared Connection Server:"
        '
        'txtStartDoc
        '
        Me.txtStartDoc.Location = New System.Drawing.Point(314, 115)
        Me.txtStartDoc.Name = "txtStartDoc"
        Me.txtStartDoc.Size = New System.Drawing.Size(190, 20)
        Me.txtStartDoc.TabIndex = 7
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(314, 37)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(190, 20)
        Me.txtDate.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(311, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Start with Doc #:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(311, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Date:"
        '
        'txtDestDatabase
        '
        Me.txtDestDatabase.Location = New System.Drawing.Point(9, 76)
        Me.txtDestDatabase.Name = "txtDestDatabase"
        Me.txtDestDatabase.Size = New System.Drawing.Size(257, 20)
        Me.txtDestDatabase.TabIndex = 3
        '
        'txtDestSql
        '
        Me.txtDestSql.Location = New System.Drawing.Point(9, 37)
        Me.txtDestSql.Name = "txtDestSql"
        Me.txtDestSql.Size = New System.Drawing.Size(257, 20)
        Me.txtDestSql.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Database"
        '
        'cboDepartments
        '
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Location = New System.Drawing.Point(314, 76)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.Size = New System.Drawing.Size(190, 21)
        Me.cboDepartments.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Server"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(311, 60)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Department:"
        '
        'linkSaveSettings
        '
        Me.linkSaveSettings.AutoSize = True
        Me.linkSaveSettings.Location = New System.Drawing.Point(413, 440)
        Me.linkSaveSettings.Name = "linkSaveSettings"
        Me.linkSaveSettings.Size = New System.Drawing.Size(107, 13)
        Me.linkSaveSettings.TabIndex = 2
        Me.linkSaveSettings.TabStop = True
        Me.linkSaveSettings.Text = "Save Server Settings"
        Me.linkSaveSettings.Visible = False
        '
        'grpAreas
        '
        Me.grpAreas.Controls.Add(Me.chkImages)
        Me.grpAreas.Controls.Add(Me.chkML)
        Me.grpAreas.Controls.Add(Me.chkERText)
        Me.grpAreas.Controls.Add(Me.chkRelated)
        Me.grpAreas.Controls.Add(Me.chkRedactions)
        Me.grpAreas.Controls.Add(Me.chkNames)
        Me.grpAreas.Controls.Add(Me.chkLegal)
        Me.grpAreas.Controls.Add(Me.chkDocs)
        Me.grpAreas.Controls.Add(Me.chkMapData)
        Me.grpAreas.Controls.Add(Me.chkSubdiv)
        Me.grpAreas.Controls.Add(Me.chkInst)
        Me.grpAreas.Location = New System.Drawing.Point(16, 314)
        Me.grpAreas.Name = "grpAreas"
        Me.grpAreas.Size = New System.Drawing.Size(510, 104)
        Me.grpAreas.TabIndex = 3
        Me.grpAreas.TabStop = False
        Me.grpAreas.Text = "Conversion Sections"
        '
        'chkImages
        '
        Me.chkImages.AutoSize = True
        Me.chkImages.Location = New System.Drawing.Point(410, 75)
        Me.chkImages.Name = "chkImages"
        Me.chkImages.Size = New System.Drawing.Size(60, 17)
        Me.chkImages.TabIndex = 10
        Me.chkImages.Text = "Images"
        Me.chkImages.UseVisualStyleBackColor = True
        '
        'chkML
        '
        Me.chkML.AutoSize = True
        Me.chkML.Enabled = False
        Me.chkML.Location = New System.Drawing.Point(263, 75)
        Me.chkML.Name = "chkML"
        Me.chkML.Size = New System.Drawing.Size(112, 17)
        Me.chkML.TabIndex = 9
        Me.chkML.Text = "Marriage Licenses"
        Me.chkML.UseVisualStyleBackColor = True
        '
        'chkERText
        '
        Me.chkERText.AutoSize = True
        Me.chkERText.Enabled = False
        Me.chkERText.Location = New System.Drawing.Point(410, 29)
        Me.chkERText.Name = "chkERText"
        Me.chkERText.Size = New System.Drawing.Size(65, 17)
        Me.chkERText.TabIndex = 8
        Me.chkERText.Text = "ER Text"
        Me.chkERText.UseVisualStyleBackColor = True
        '
        'chkRelated
        '
        Me.chkRelated.AutoSize = True
        Me.chkRelated.Location = New System.Drawing.Point(263, 52)
        Me.chkRelated.Name = "chkRelated"
        Me.chkRelated.Size = New System.Drawing.Size(91, 17)
        Me.chkRelated.TabIndex = 7
        Me.chkRelated.Text = "Related Docs"
        Me.chkRelated.UseVisualStyleBackColor = True
        '
        'chkRedactions
        '
        Me.chkRedactions.AutoSize = True
        Me.chkRedactions.Enabled = False
        Me.chkRedactions.Location = New System.Drawing.Point(410, 52)
        Me.chkRedactions.Name = "chkRedactions"
        Me.chkRedactions.Size = New System.Drawing.Size(80, 17)
        Me.chkRedactions.TabIndex = 6
        Me.chkRedactions.Text = "Redactions"
        Me.chkRedactions.UseVisualStyleBackColor = True
        '
        'chkNames
        '
        Me.chkNames.AutoSize = True
        Me.chkNames.Location = New System.Drawing.Point(165, 75)
        Me.chkNames.Name = "chkNames"
        Me.chkNames.Size = New System.Drawing.Size(58, 17)
        Me.chkNames.TabIndex = 5
        Me.chkNames.Text = "Parties"
        Me.chkNames.UseVisualStyleBackColor = True
        '
        'chkLegal
        '
        Me.chkLegal.AutoSize = True
        Me.chkLegal.Location = New System.Drawing.Point(165, 52)
        Me.chkLegal.Name = "chkLegal"
        Me.chkLegal.Size = New System.Drawing.Size(57, 17)
        Me.chkLegal.TabIndex = 4
        Me.chkLegal.Text = "Legals"
        Me.chkLegal.UseVisualStyleBackColor = True
        '
        'chkDocs
        '
        Me.chkDocs.AutoSize = True
        Me.chkDocs.Location = New System.Drawing.Point(165, 29)
        Me.chkDocs.Name = "chkDocs"
        Me.chkDocs.Size = New System.Drawing.Size(80, 17)
        Me.chkDocs.TabIndex = 3
        Me.chkDocs.Text = "Documents"
        Me.chkDocs.UseVisualStyleBackColor = True
        '
        'chkMapData
        '
        Me.chkMapData.AutoSize = True
        Me.chkMapData.Enabled = False
        Me.chkMapData.Location = New System.Drawing.Point(261, 29)
        Me.chkMapData.Name = "chkMapData"
        Me.chkMapData.Size = New System.Drawing.Size(73, 17)
        Me.chkMapData.TabIndex = 2
        Me.chkMapData.Text = "Map Data"
        Me.chkMapData.UseVisualStyleBackColor = True
        '
        'chkSubdiv
        '
        Me.chkSubdiv.AutoSize = True
        Me.chkSubdiv.Enabled = False
        Me.chkSubdiv.Location = New System.Drawing.Point(9, 52)
        Me.chkSubdiv.Name = "chkSubdiv"
        Me.chkSubdiv.Size = New System.Drawing.Size(107, 17)
        Me.chkSubdiv.TabIndex = 1
        Me.chkSubdiv.Text = "City/Subdivisions"
        Me.chkSubdiv.UseVisualStyleBackColor = True
        '
        'chkInst
        '
        Me.chkInst.AutoSize = True
        Me.chkInst.Location = New System.Drawing.Point(9, 29)
        Me.chkInst.Name = "chkInst"
        Me.chkInst.Size = New System.Drawing.Size(80, 17)
        Me.chkInst.TabIndex = 0
        Me.chkInst.Text = "Instruments"
        Me.chkInst.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(16, 546)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(525, 20)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Status..."
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Location = New System.Drawing.Point(431, 505)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(112, 23)
        Me.btnConvert.TabIndex = 5
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(18, 523)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblVersion.TabIndex = 6
        Me.lblVersion.Text = "Version"
        '
        'chkSearch
        '
        Me.chkSearch.AutoSize = True
        Me.chkSearch.Location = New System.Drawing.Point(147, 63)
        Me.chkSearch.Name = "chkSearch"
        Me.chkSearch.Size = New System.Drawing.Size(189, 17)
        Me.chkSearch.TabIndex = 7
        Me.chkSearch.Text = "Search all folders in image location"
        Me.chkSearch.UseVisualStyleBackColor = True
        '
        'gbImageOptions
        '
        Me.gbImageOptions.Controls.Add(Me.radMove)
        Me.gbImageOptions.Controls.Add(Me.chkSearch)
        Me.gbImageOptions.Controls.Add(Me.radCopySkip)
        Me.gbImageOptions.Controls.Add(Me.radCopy)
        Me.gbImageOptions.Location = New System.Drawing.Point(12, 424)
        Me.gbImageOptions.Name = "gbImageOptions"
        Me.gbImageOptions.Size = New System.Drawing.Size(342, 84)
        Me.gbImageOptions.TabIndex = 8
        Me.gbImageOptions.TabStop = False
        Me.gbImageOptions.Text = "Image Options"
        '
        'radMove
        '
        Me.radMove.AutoSize = True
        Me.radMove.Location = New System.Drawing.Point(20, 63)
        Me.radMove.Name = "radMove"
        Me.radMove.Size = New System.Drawing.Size(88, 17)
        Me.radMove.TabIndex = 10
        Me.radMove.TabStop = True
        Me.radMove.Text = "Move images"
        Me.radMove.UseVisualStyleBackColor = True
        '
        'radCopySkip
        '
        Me.radCopySkip.AutoSize = True
        Me.radCopySkip.Location = New System.Drawing.Point(20, 41)
        Me.radCopySkip.Name = "radCopySkip"
        Me.radCopySkip.Size = New System.Drawing.Size(148, 17)
        Me.radCopySkip.TabIndex = 9
        Me.radCopySkip.TabStop = True
        Me.radCopySkip.Text = "Copy, skip existing images"
        Me.radCopySkip.UseVisualStyleBackColor = True
        '
        'radCopy
        '
        Me.radCopy.AutoSize = True
        Me.radCopy.Location = New System.Drawing.Point(20, 19)
        Me.radCopy.Name = "radCopy"
        Me.radCopy.Size = New System.Drawing.Size(172, 17)
        Me.radCopy.TabIndex = 0
        Me.radCopy.TabStop = True
        Me.radCopy.Text = "Copy, overwrite existing images"
        Me.radCopy.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem1, Me.ConnectionsToolStripMenuItem1, Me.LogToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(564, 24)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem1
        '
        Me.FileToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveServerSettingsToolStripMenuItem1, Me.BalancingReportToolStripMenuItem, Me.DocCountReportToolStripMenuItem, Me.MarriageLicenseReportToolStripMenuItem, Me.TitlesReportToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem1})
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem1.Text = "File"
        '
        'SaveServerSettingsToolStripMenuItem1
        '
        Me.SaveServerSettingsToolStripMenuItem1.Name = "SaveServerSettingsToolStripMenuItem1"
        Me.SaveServerSettingsToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.SaveServerSettingsToolStripMenuItem1.Text = "SaveServer Settings"
        '
        'BalancingReportToolStripMenuItem
        '
        Me.BalancingReportToolStripMenuItem.Name = "BalancingReportToolStripMenuItem"
        Me.BalancingReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.BalancingReportToolStripMenuItem.Text = "Balancing Report"
        '
        'DocCountReportToolStripMenuItem
        '
        Me.DocCountReportToolStripMenuItem.Name = "DocCountReportToolStripMenuItem"
        Me.DocCountReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.DocCountReportToolStripMenuItem.Text = "Doc Count Report"
        '
        'MarriageLicenseReportToolStripMenuItem
        '
        Me.MarriageLicenseReportToolStripMenuItem.Name = "MarriageLicenseReportToolStripMenuItem"
        Me.MarriageLicenseReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.MarriageLicenseReportToolStripMenuItem.Text = "Marriage License Report"
        '
        'TitlesReportToolStripMenuItem
        '
        Me.TitlesReportToolStripMenuItem.Name = "TitlesReportToolStripMenuItem"
        Me.TitlesReportToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.TitlesReportToolStripMenuItem.Text = "Titles Report"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(198, 6)
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(201, 22)
        Me.ExitToolStripMenuItem1.Text = "Exit"
        '
        'ConnectionsToolStripMenuItem1
        '
        Me.ConnectionsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckSourceToolStripMenuItem1, Me.CheckDestinationToolStripMenuItem1, Me.CheckSharedConnectionToolStripMenuItem})
        Me.ConnectionsToolStripMenuItem1.Name = "ConnectionsToolStripMenuItem1"
        Me.ConnectionsToolStripMenuItem1.Size = New System.Drawing.Size(86, 20)
        Me.ConnectionsToolStripMenuItem1.Text = "Connections"
        '
        'CheckSourceToolStripMenuItem1
        '
        Me.CheckSourceToolStripMenuItem1.Name = "CheckSourceToolStripMenuItem1"
        Me.CheckSourceToolStripMenuItem1.Size = New System.Drawing.Size(211, 22)
        Me.CheckSourceToolStripMenuItem1.Text = "Check Source"
        '
        'CheckDestinationToolStripMenuItem1
        '
        Me.CheckDestinationToolStripMenuItem1.Name = "CheckDestinationToolStripMenuItem1"
        Me.CheckDestinationToolStripMenuItem1.Size = New System.Drawing.Size(211, 22)
        Me.CheckDestinationToolStripMenuItem1.Text = "Check Destination"
        '
        'CheckSharedConnectionToolStripMenuItem
        '
        Me.CheckSharedConnectionToolStripMenuItem.Name = "CheckSharedConnectionToolStripMenuItem"
        Me.CheckSharedConnectionToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.CheckSharedConnectionToolStripMenuItem.Text = "Check Shared Connection"
        '
        'LogToolStripMenuItem1
        '
        Me.LogToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewConversionLogToolStripMenuItem1})
        Me.LogToolStripMenuItem1.Name = "LogToolStripMenuItem1"
        Me.LogToolStripMenuItem1.Size = New System.Drawing.Size(39, 20)
        Me.LogToolStripMenuItem1.Text = "Log"
        '
        'ViewConversionLogToolStripMenuItem1
        '
        Me.ViewConversionLogToolStripMenuItem1.Name = "ViewConversionLogToolStripMenuItem1"
        Me.ViewConversionLogToolStripMenuItem1.Size = New System.Drawing.Size(185, 22)
        Me.ViewConversionLogToolStripMenuItem1.Text = "View Conversion Log"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveServerSettingsToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'SaveServerSettingsToolStripMenuItem
        '
        Me.SaveServerSettingsToolStripMenuItem.Name = "SaveServerSettingsToolStripMenuItem"
        Me.SaveServerSettingsToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.SaveServerSettingsToolStripMenuItem.Text = "Save Server Settings"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ReportsToolStripMenuItem.Text = "Balancing Report"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ConnectionsToolStripMenuItem
        '
        Me.ConnectionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckSourceToolStripMenuItem, Me.CheckDestinationToolStripMenuItem})
        Me.ConnectionsToolStripMenuItem.Name = "ConnectionsToolStripMenuItem"
        Me.ConnectionsToolStripMenuItem.Size = New System.Drawing.Size(86, 20)
        Me.ConnectionsToolStripMenuItem.Text = "Connections"
        '
        'CheckSourceToolStripMenuItem
        '
        Me.CheckSourceToolStripMenuItem.Name = "CheckSourceToolStripMenuItem"
        Me.CheckSourceToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.CheckSourceToolStripMenuItem.Text = "Check Source"
        '
        'CheckDestinationToolStripMenuItem
        '
        Me.CheckDestinationToolStripMenuItem.Name = "CheckDestinationToolStripMenuItem"
        Me.CheckDestinationToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.CheckDestinationToolStripMenuItem.Text = "Check Destination"
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewConversionLogToolStripMenuItem})
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.LogToolStripMenuItem.Text = "Log"
        '
        'ViewConversionLogToolStripMenuItem
        '
        Me.ViewConversionLogToolStripMenuItem.Name = "ViewConversionLogToolStripMenuItem"
        Me.ViewConversionLogToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ViewConversionLogToolStripMenuItem.Text = "View Conversion Log"
        '
        'dlgFile
        '
        Me.dlgFile.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(545, 271)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.grpSource)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(537, 245)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Source"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.grpDest)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(537, 245)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Destination"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 579)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.gbImageOptions)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.grpAreas)
        Me.Controls.Add(Me.linkSaveSettings)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Traning Conversion of the future"
        Me.grpSource.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.grpDest.ResumeLayout(False)
        Me.grpDest.PerformLayout()
        Me.grpAreas.ResumeLayout(False)
        Me.grpAreas.PerformLayout()
        Me.gbImageOptions.ResumeLayout(False)
        Me.gbImageOptions.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpSource As System.Windows.Forms.GroupBox
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcData As System.Windows.Forms.TextBox
    Friend WithEvents btnLog As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSrcBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpDest As System.Windows.Forms.GroupBox
    Friend WithEvents txtDestDatabase As System.Windows.Forms.TextBox
    Friend WithEvents cboDepartments As System.Windows.Forms.ComboBox
    Friend WithEvents txtDestSql As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents linkSaveSettings As System.Windows.Forms.LinkLabel
    Friend WithEvents grpAreas As System.Windows.Forms.GroupBox
    Friend WithEvents chkERText As System.Windows.Forms.CheckBox
    Friend WithEvents chkRelated As System.Windows.Forms.CheckBox
    Friend WithEvents chkRedactions As System.Windows.Forms.CheckBox
    Friend WithEvents chkNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkLegal As System.Windows.Forms.CheckBox
    Friend WithEvents chkDocs As System.Windows.Forms.CheckBox
    Friend WithEvents chkMapData As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubdiv As System.Windows.Forms.CheckBox
    Friend WithEvents chkInst As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtSrcImages As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnImageBrowse As System.Windows.Forms.Button
    Friend WithEvents chkSearch As System.Windows.Forms.CheckBox
    Friend WithEvents gbImageOptions As System.Windows.Forms.GroupBox
    Friend WithEvents radMove As System.Windows.Forms.RadioButton
    Friend WithEvents radCopySkip As System.Windows.Forms.RadioButton
    Friend WithEvents radCopy As System.Windows.Forms.RadioButton
    Friend WithEvents txtStartDoc As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSrcServer As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveServerSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckDestinationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewConversionLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkML As System.Windows.Forms.CheckBox
    Friend WithEvents chkImages As System.Windows.Forms.CheckBox
    Friend WithEvents txtSrcFiles As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents FileToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveServerSettingsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BalancingReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckSourceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckDestinationToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewConversionLogToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents txtDataFile As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DocCountReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSharedServer As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MarriageLicenseReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TitlesReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CheckSharedConnectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

End Class
