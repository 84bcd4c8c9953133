Imports ConversionStorage

Public Class frmMain

#Region "Methods"

    ''' <summary>
    ''' mLogFile must already have been opened by Convert. Once Convert closes the writer, the
    ''' closed FileStream reports CanWrite as False, so later messages go to the debug output rather
    ''' than the file.
    ''' </summary>
    Public Sub WriteLogEntry(ByVal msg As String)
        ' writes an entry to our log file
        If (mLogFile.CanWrite) Then
            mLogWriter.WriteLine(msg)
        Else
            Debug.WriteLine("Can't write to log")
        End If
    End Sub

    ''' <summary>
    ''' The TabControl itself is not disabled, so tabs can still be switched while the group boxes
    ''' inside them are disabled.
    ''' </summary>
    Public Sub SetFormState(Enabled As Boolean)
        ' sets group boxes, buttons and menu to the current enabled state (enabled or disabled while running conversions)
        grpSource.Enabled = Enabled
        grpDest.Enabled = Enabled
        grpAreas.Enabled = Enabled
        gbImageOptions.Enabled = Enabled
        linkSaveSettings.Enabled = Enabled
        btnConvert.Enabled = Enabled
        MenuStrip1.Enabled = Enabled

    End Sub

    ''' <summary>
    ''' Each field here has a matching line in LoadSettings. A setting added to one list must be
    ''' added to the other.
    ''' </summary>
    Public Sub SaveSettings()
        ' saves settings
        My.Settings.SourceServer = txtSrcServer.Text
        My.Settings.SourceData = txtSrcData.Text
        My.Settings.DestServer = txtDestSql.Text
        My.Settings.DestDatabase = txtDestDatabase.Text
        My.Settings.LogFolder = txtLog.Text
        My.Settings.ImageLocation = txtSrcImages.Text
        My.Settings.SourceText = txtSrcFiles.Text
        My.Settings.SharedServer = txtSharedServer.Text
        My.Settings.SourceDataFile = txtDataFile.Text
        My.Settings.Save()
        MessageBox.Show("Server settings were successfully saved", "Settings Saved", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Public Sub LoadSettings()
        ' loads settings
        txtSrcServer.Text = My.Settings.SourceServer
        txtSrcData.Text = My.Settings.SourceData
        txtDestSql.Text = My.Settings.DestServer
        txtDestDatabase.Text = My.Settings.DestDatabase
        txtLog.Text = My.Settings.LogFolder
        txtSrcImages.Text = My.Settings.ImageLocation
        txtSrcFiles.Text = My.Settings.SourceText
        txtSharedServer.Text = My.Settings.SharedServer
        txtDataFile.Text = My.Settings.SourceDataFile
    End Sub

    ''' <summary>
    ''' Fills cboDepartments from the Departments table of the destination database named in the
    ''' text boxes, through OLE DB with Windows authentication.
    ''' </summary>
    Public Sub LoadDepartments()
        Dim conn As New System.Data.OleDb.OleDbConnection
        Dim comm As New System.Data.OleDb.OleDbCommand
        Dim rs As System.Data.OleDb.OleDbDataReader
        Dim connString As String
        Dim sql As String
        Dim server As String = txtDestSql.Text
        Dim data As String = txtDestDatabase.Text

        connString = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;" & _
        "Initial Catalog=[database];Data Source=[server];"

        connString = connString.Replace("[server]", server)
        connString = connString.Replace("[database]", data)

        conn.ConnectionString = connString
        conn.Open()
        comm.Connection = conn
        sql = "SELECT DeptName FROM Departments ORDER BY DeptName"
        comm.CommandText = sql
        ' ExecuteReader runs before Items.Clear, so a failure here leaves the previous department
        ' list untouched.
        rs = comm.ExecuteReader
        cboDepartments.Items.Clear()
        ' The empty first entry sits ahead of the sorted department names and gives the combo a
        ' blank choice.
        cboDepartments.Items.Add("")
        Do While rs.Read
            ' Concatenating with "" turns a DBNull DeptName into an empty string instead of
            ' throwing.
            cboDepartments.Items.Add(rs.Item("DeptName") & "")
        Loop
        rs.Close()
        conn.Close()
    End Sub

#End Region

#Region "UI Event Handlers"

    Private Sub linkSaveSettings_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkSaveSettings.LinkClicked
        ' save settings
        SaveSettings()
    End Sub

    Private Sub btnSrcBrowse_Click(sender As Object, e As EventArgs) Handles btnSrcBrowse.Click
        ' bring up the folder dialog box
        If (dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtSrcFiles.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        ' bring up the folder dialog box
        If (dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtLog.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSettings()
        Me.Text = "BraneRa"

        ' The source is read from the text-file folder and data file name, so the server and
        ' database inputs are hidden. Their saved values are still loaded into them.
        Label8.Visible = False
        txtSrcServer.Visible = False
        Label1.Visible = False
        txtSrcData.Visible = False

        Label9.Visible = True
        txtSrcFiles.Visible = True

        Label11.Visible = True
        txtDataFile.Visible = True
        ' CurrentDeployment throws when the app was not installed through ClickOnce. In that case
        ' the assembly's product version is shown instead.
        If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
            lblVersion.Text = "Version " & System.Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.ToString
        Else
            lblVersion.Text = "Version " & Application.ProductVersion
        End If
    End Sub

    Private Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Convert()
        ' The message shows only when mWarning is still False after Convert returns. If Convert
        ' throws, neither this nor anything after it runs.
        If Not (mWarning) Then
            MessageBox.Show("Done")
        End If
    End Sub

    ''' <summary>
    ''' Runs synchronously from the Convert button on the UI thread, so the window does not repaint
    ''' or respond until every checked section finishes. Expects the text-file folder, destination
    ''' server and database, and log folder to be filled in.
    ''' </summary>
    Public Sub Convert()
        ' use the user-defined options to start conversion process
        Dim destConnString As String
        Dim destServer As String
        Dim destDb As String
        Dim logFolder As String
        Dim textFileLocation As String
        Dim conn As System.Data.Odbc.OdbcConnection
        Dim sqlConn As SqlClient.SqlConnection
        Dim cmdConvLog As SqlClient.SqlCommand
        Dim convTableIns As String
        Dim cmdConvKey As SqlClient.SqlCommand
        Dim keyTableIns As String


        destServer = txtDestSql.Text
        destDb = txtDestDatabase.Text
        logFolder = txtLog.Text
        textFileLocation = txtSrcFiles.Text

        ' first make sure there is an odbc connection to the text file folder              
        conn = New System.Data.Odbc.OdbcConnection
        ' I don't know if 32 or 64 bit drivers are installed. If you configure a new DSN via control panel
        ' and select format text files, you'll get a weird DSN name with a random string of characters in it.
        ' the dialog box is where you enter the path to the text files.
        conn.ConnectionString = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq=" & textFileLocation
        ' for 64 bit: if you attempt to open that DSN via Data Sources in the control panel, it will say you should use
        ' MS Access Text files. I modified the registry and changed the icon to text file and the new ODBC entry shows
        ' with that weird name of Microsoft Access Text Files* or something. That driver source is on this machine.
        conn.Open()

        ' make sure the text file path ends in a back slash
        If Not textFileLocation.EndsWith("\") Then
            textFileLocation += "\"
        End If

        DataController.CreateConnectionString(destServer, destDb)
        ' create a connection to the destination database so we can insert rows into the conversion log and key tables
        destConnString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", destDb), "[server]", destServer)
        sqlConn = New SqlClient.SqlConnection(destConnString)
        sqlConn.Open()
        ' Tables are created only when absent. An existing ConversionLog or ConversionKey is never
        ' altered, so a column added to these CREATE statements reaches only databases that do not
        ' have the table yet.
        If Not HasConversionTable(sqlConn, "ConversionLog") Then
            ' add this table
            cmdConvLog = New SqlClient.SqlCommand
            cmdConvLog.Connection = sqlConn
            convTableIns = "CREATE TABLE ConversionLog ([LogId] int IDENTITY(1,1) NOT NULL, [DocNumber] varchar(50), [ConversionSection] varchar(50), " & _
                  "[Type] varchar(50), [EventTime] DateTime, [ActionTaken] varchar(50), [Corrected] bit, [Comment] varchar(255), [OriginalValue] varchar(MAX), [NewValue] varchar(MAX), " & _
                  "[Exception] varchar(MAX), [InnerException] varchar(MAX), [DocID] int, " & _
                  "CONSTRAINT [PK_ConversionLog] PRIMARY KEY CLUSTERED ([LogId] ASC))"
            cmdConvLog.CommandText = convTableIns
            cmdConvLog.ExecuteNonQuery()

            ' SQL Server scopes index names to their table, so the same name idxID on
            ' ConversionLog and ConversionKey does not clash.
            convTableIns = "CREATE INDEX idxID ON ConversionLog (DocID, DocNumber)"
            cmdConvLog.CommandText = convTableIns
            cmdConvLog.ExecuteNonQuery()

            ' the conversion log table is created, so set the option to start writing to it
            SetOption("conversion_data_enabled", "yes", sqlConn, Nothing)
            cmdConvLog.Dispose()
        End If
        If Not HasConversionTable(sqlConn, "ConversionKey") Then
            cmdConvKey = New SqlClient.SqlCommand
            cmdConvKey.Connection = sqlConn
            keyTableIns = "CREATE TABLE ConversionKey ([DocID] int, [DocumentID] varchar(50), [Department] varchar(50), [AttachmentID] varchar(50))"
            cmdConvKey.CommandText = keyTableIns
            cmdConvKey.ExecuteNonQuery()

            keyTableIns = "CREATE INDEX idxID ON ConversionKey (DocID, DocumentID)"
            cmdConvKey.CommandText = keyTableIns
            cmdConvKey.ExecuteNonQuery()
        End If

        ' make sure the log folder ends in a back slash
        If Not logFolder.EndsWith("\") Then
            logFolder += "\"
        End If

        ' disable the form
        Cursor = Cursors.WaitCursor
        SetFormState(False)

        ' open our log files
        mLogFile = New System.IO.FileStream(logFolder & "log.txt", System.IO.FileMode.Append)
        mLogWriter = New System.IO.StreamWriter(mLogFile)
        WriteLogEntry("Begin conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
        ' Sections run in this fixed order, one after another, on the UI thread. Any exception
        ' ends the run at that point, including the NotImplementedException branches below. When
        ' that happens the end entry is not written, but the log writer and both connections are
        ' still closed and the form is enabled again.
        Try
            If (chkInst.Checked) Then
                ' do we have any instruments to convert?
                WriteLogEntry("Converting instruments...")
                ConvertInstruments(conn, sqlConn)
            End If
            If (chkSubdiv.Checked) Then
                ' do we have any subdivisions to convert?
                WriteLogEntry("Converting subdivisions...")
                ' The designer creates chkSubdiv, chkMapData, chkRedactions, chkERText and chkML
                ' disabled. These throwing branches are reached only if one of those boxes gets
                ' enabled.
                Throw New NotImplementedException("City/Subdivisions processor is not set up yet!")
            End If
            If (chkDocs.Checked) Then
                ' convert the documents
                WriteLogEntry("Converting documents...")
                ConvertDocs(conn, sqlConn)
            End If
            If (chkLegal.Checked) Then
                ' convert the legals
                WriteLogEntry("Converting legals...")
                ConvertLegals(conn, sqlConn)
            End If
            If (chkNames.Checked) Then
                ' import from text files 
                WriteLogEntry("Converting parties...")
                ConvertParties(conn, sqlConn)
            End If
            If (chkMapData.Checked) Then
                ' convert map data
                WriteLogEntry("Converting Map Data...")
                Throw New NotImplementedException("Map Data processor is not set up yet!")
            End If
            If (chkRedactions.Checked) Then
                ' convert redactions
                WriteLogEntry("Converting Redactions...")
                Throw New NotImplementedException("Redactions processor is not set up yet!")
            End If
            If (chkRelated.Checked) Then
                ' convert related documents
                WriteLogEntry("Converting related docs...")
                ConvertRelatedDocs(conn, sqlConn)
            End If
            If (chkERText.Checked) Then
                ' convert ER text
                WriteLogEntry("Converting ER Text...")
                Throw New NotImplementedException("ER Text processor is not set up yet!")
            End If

            If (chkML.Checked) Then
                ' convert marriage licenses
                WriteLogEntry("Converting marriage licenses...")
                Throw New NotImplementedException("Marriage Licenses processor is not set up yet!")
            End If

            If (chkImages.Checked) Then
                ' do we have any images to convert?
                WriteLogEntry("Converting images...")
                ConvertImages(conn, sqlConn)
            End If
            ' do a wrap up activity
            WriteLogEntry("End conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]" & Environment.NewLine & Environment.NewLine)
            UpdateStatus("Conversion complete!", True)
        Finally
            ' close the log files
            mLogWriter.Flush()
            mLogWriter.Close()
            ' enable the form
            Cursor = Cursors.Default
            SetFormState(True)
            ' close connections to ODBC source and SQL 
            conn.Close()
            conn.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Any failure, such as an unreachable server or a missing Departments table, is swallowed
    ''' here.
    ''' </summary>
    Private Sub txtDestDatabase_Leave(sender As Object, e As EventArgs) Handles txtDestDatabase.Leave
        Try
            LoadDepartments()
        Catch ex As Exception
            ' it's fine don't notify the user
        End Try

    End Sub

    Private Sub btnImageBrowse_Click(sender As Object, e As EventArgs) Handles btnImageBrowse.Click
        ' bring up the folder dialog box
        If (dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtSrcImages.Text = dlgFolder.SelectedPath
        End If

    End Sub

    Private Sub radCopySkip_CheckedChanged(sender As Object, e As EventArgs) Handles radCopySkip.CheckedChanged
    End Sub

    ''' <summary>
    ''' Opens its own connection from the destination text boxes and passes it, with the log folder,
    ''' to DoDocCountsReport.
    ''' </summary>
    Public Sub CreateDocCountReport()
        Dim sqlServerName As String
        Dim sqlDbName As String
        Dim sqlConn As SqlClient.SqlConnection
        Dim logFolder As String

        sqlConn = New SqlClient.SqlConnection

        sqlServerName = txtDestSql.Text
        sqlDbName = txtDestDatabase.Text
        logFolder = txtLog.Text
        ' build the connection string
        sqlConn.ConnectionString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", sqlDbName), "[server]", sqlServerName)
        ' open the connection to database
        sqlConn.Open()
        ' Set after Open, so a failed connection throws with the cursor unchanged. An exception
        ' from the report still resets the cursor and closes the connection.
        Cursor = Cursors.WaitCursor

        Try
            DoDocCountsReport(sqlConn, logFolder)
        Finally
            Cursor = Cursors.Default
            ' close the connection
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Sub

    Public Sub CreateMarriageLicenseReport()
        Dim sqlServerName As String
        Dim sqlDbName As String
        Dim sqlConn As SqlClient.SqlConnection
        Dim logFolder As String

        sqlConn = New SqlClient.SqlConnection

        sqlServerName = txtDestSql.Text
        sqlDbName = txtDestDatabase.Text
        logFolder = txtLog.Text
        ' build the connection string
        sqlConn.ConnectionString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", sqlDbName), "[server]", sqlServerName)
        ' open the connection to database
        sqlConn.Open()
        Cursor = Cursors.WaitCursor

        Try
            DoMarriageLicenseBalanceReport(sqlConn, logFolder)
        Finally
            Cursor = Cursors.Default
            ' close the connection
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Sub

    Public Sub CreateTitlesReport()
        Dim sqlServerName As String
        Dim sqlDbName As String
        Dim sqlConn As SqlClient.SqlConnection
        Dim logFolder As String

        sqlConn = New SqlClient.SqlConnection

        sqlServerName = txtDestSql.Text
        sqlDbName = txtDestDatabase.Text
        logFolder = txtLog.Text
        ' build the connection string
        sqlConn.ConnectionString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", sqlDbName), "[server]", sqlServerName)
        ' open the connection to database
        sqlConn.Open()
        Cursor = Cursors.WaitCursor

        Try
            DoTitlesBalancingReport(sqlConn, logFolder)
        Finally
            Cursor = Cursors.Default
            ' close the connection
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Sub

    Public Sub CreateConversionReport()
        Dim sqlServerName As String
        Dim sqlDbName As String
        Dim sqlConn As SqlClient.SqlConnection
        Dim logFolder As String

        sqlConn = New SqlClient.SqlConnection

        sqlServerName = txtDestSql.Text
        sqlDbName = txtDestDatabase.Text
        logFolder = txtLog.Text
        ' build the connection string
        sqlConn.ConnectionString = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", sqlDbName), "[server]", sqlServerName)
        ' open the connection to database
        sqlConn.Open()
        Cursor = Cursors.WaitCursor

        Try
            DoConversionReport(sqlConn, logFolder)
        Finally
            Cursor = Cursors.Default
            ' close the connection
            sqlConn.Close()
            sqlConn.Dispose()
        End Try

    End Sub

    Private Sub btnTest_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub SaveServerSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveServerSettingsToolStripMenuItem.Click
        SaveSettings()
    End Sub

    Private Sub CheckSourceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckSourceToolStripMenuItem.Click
        Dim connectFailed As Boolean
        Dim conn As System.Data.OleDb.OleDbConnection
        Dim connString As String

        Dim server As String = txtSrcServer.Text
        Dim data As String = txtSrcData.Text

        connString = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;" & _
            "Initial Catalog=[database];Data Source=[server];"
        connString = Replace(Replace(connString, "[database]", data), "[server]", server)

        Try
            ' Where OLE DB is missing, making the connection already fails.
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = connString
            conn.Open()
            conn.Close()
        Catch ex As Exception
            connectFailed = True
        End Try
        If (connectFailed) Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub CheckDestinationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckDestinationToolStripMenuItem.Click
        Dim connectFailed As Boolean
        Dim conn As System.Data.SqlClient.SqlConnection
        Dim connString As String
        Dim server As String = txtDestSql.Text
        Dim data As String = txtDestDatabase.Text

        connString = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        connString = Replace(Replace(connString, "[database]", data), "[server]", server)
        conn = New SqlClient.SqlConnection
        conn.ConnectionString = connString

        Try
            conn.Open()
            conn.Close()
        Catch ex As Exception
            connectFailed = True
        End Try
        If (connectFailed) Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ReportsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReportsToolStripMenuItem.Click
        CreateConversionReport()
    End Sub

    Private Sub radSrc_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub ViewConversionLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewConversionLogToolStripMenuItem.Click
        ' create new instance of frmLog
        Dim frm As New frmLog
        frm.ServerName = txtDestSql.Text
        frm.DatabaseName = txtDestDatabase.Text
        frm.ShowDialog()
    End Sub

    Private Sub txtDate_Leave(sender As Object, e As EventArgs) Handles txtDate.Leave
        txtDate.Text = GlobalMethods.AutoFormatDate(txtDate.Text)
    End Sub

    Private Sub txtDate_TextChanged(sender As Object, e As EventArgs) Handles txtDate.TextChanged
    End Sub

    Private Sub ViewConversionLogToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ViewConversionLogToolStripMenuItem1.Click
        ' create new instance of frmLog
        Dim frm As New frmLog
        frm.ServerName = txtDestSql.Text
        frm.DatabaseName = txtDestDatabase.Text
        frm.ShowDialog()
    End Sub

    Private Sub CheckSourceToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CheckSourceToolStripMenuItem1.Click
        Dim connectFailed As Boolean
        Dim conn As System.Data.OleDb.OleDbConnection
        Dim connString As String
        Dim server As String = txtSrcServer.Text
        Dim data As String = txtSrcData.Text

        connString = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;" & _
            "Initial Catalog=[database];Data Source=[server];"
        connString = Replace(Replace(connString, "[database]", data), "[server]", server)

        Try
            ' Where OLE DB is missing, making the connection already fails.
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = connString
            conn.Open()
            conn.Close()
        Catch ex As Exception
            connectFailed = True
        End Try
        If (connectFailed) Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub CheckDestinationToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CheckDestinationToolStripMenuItem1.Click
        Dim connectFailed As Boolean
        Dim conn As System.Data.SqlClient.SqlConnection
        Dim connString As String
        Dim server As String = txtDestSql.Text
        Dim data As String = txtDestDatabase.Text

        connString = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        connString = Replace(Replace(connString, "[database]", data), "[server]", server)
        conn = New SqlClient.SqlConnection
        conn.ConnectionString = connString

        Try
            conn.Open()
            conn.Close()
        Catch ex As Exception
            connectFailed = True
        End Try
        If (connectFailed) Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub CheckSharedConnectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckSharedConnectionToolStripMenuItem.Click
        Dim connectFailed As Boolean

        Try
            SharedConnection.Open()
            SharedConnection.Close()
        Catch ex As Exception
            connectFailed = True
        End Try
        If (connectFailed) Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub SaveServerSettingsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SaveServerSettingsToolStripMenuItem1.Click
        SaveSettings()
    End Sub

    Private Sub BalancingReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BalancingReportToolStripMenuItem.Click
        CreateConversionReport()
    End Sub

    Private Sub ExitToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem1.Click
        Me.Close()
    End Sub

    Private Sub btnFile_Click(sender As Object, e As EventArgs) Handles btnFile.Click
        If (dlgFile.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' SafeFileName is the name without its folder; the folder comes from txtSrcFiles.
            txtDataFile.Text = dlgFile.SafeFileName
        End If
    End Sub

    Private Sub DocCountReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DocCountReportToolStripMenuItem.Click
        CreateDocCountReport()
    End Sub

    Private Sub MarriageLicenseReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarriageLicenseReportToolStripMenuItem.Click
        CreateMarriageLicenseReport()
    End Sub

    Private Sub TitlesReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TitlesReportToolStripMenuItem.Click
        CreateTitlesReport()
    End Sub

#End Region

End Class
