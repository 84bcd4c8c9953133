''' <summary>
''' The Connections, File report and Log menus against the SQL Server stand-in.
''' </summary>
Public Class DestinationTests
    ''' <summary>
    ''' Expected "caption|text" pair, in the form MessageOf returns, for a check that reaches the
    ''' database.
    ''' </summary>
    Private Const Connected = "Connection successful|Successfully connected to database"
    ''' <summary>
    ''' Shared by every failing check: a missing database, a port with no listener and the OleDb
    ''' checks all expect this same pair.
    ''' </summary>
    Private Const NotConnected = "Database or server not found|Could not connect to database"

    <Fact>
    Sub CheckDestinationConnectsToTheDatabase()
        OnUi(Sub()
             ' MainForm copies the template into a new database, so the checked catalog exists.
             Dim form = MainForm()
             Assert.Equal(Connected, MessageOf(Sub() form.CheckDestinationToolStripMenuItem1.PerformClick()))
             End Sub)
    End Sub

    <Fact>
    Sub CheckDestinationFailsForADatabaseThatDoesNotExist()
        OnUi(Sub()
             Dim form = MainForm("NoSuchDatabase")
             Assert.Equal(NotConnected, MessageOf(Sub() form.CheckDestinationToolStripMenuItem1.PerformClick()))
             End Sub)
    End Sub

    <Fact>
    Sub CheckDestinationFailsWhereNoServerListens()
        OnUi(Sub()
             Dim form = MainForm()
             ' FreePort returns a loopback port that its listener has just released, so normally
             ' nothing is listening on it; this overrides the server that MainForm set.
             form.txtDestSql.Text = "localhost," & FreePort()
             Assert.Equal(NotConnected, MessageOf(Sub() form.CheckDestinationToolStripMenuItem1.PerformClick()))
             End Sub)
    End Sub

    <Fact>
    Sub OleDbChecksAnswerThatTheyCannotConnect()
        OnUi(Sub()
             Dim form = MainForm()
             ' Both the shared-connection check and the source check are expected to report
             ' failure here, even though the destination server is running.
             Assert.Equal(NotConnected, MessageOf(Sub() form.CheckSharedConnectionToolStripMenuItem.PerformClick()))
             Assert.Equal(NotConnected, MessageOf(Sub() form.CheckSourceToolStripMenuItem1.PerformClick()))
             End Sub)
    End Sub

    <Fact>
    Sub BalancingReportCountsWhatTheDatabaseHolds()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             Dim first = New Date(2023, 3, 4, 9, 30, 0)
             Execute(db, "INSERT INTO Departments (DeptName) VALUES ('Land')")
             Execute(db, "INSERT INTO Instruments (Name, Code) VALUES ('DEED', 'D')")
             Execute(db, "INSERT INTO Instruments (Name, Code) VALUES ('LIEN', 'L')")
             ' Identity values are taken to start at 1 in insertion order, so this becomes DocID 1
             ' in department 1. ReceiptID 0 is what the report counts as "no receipt".
             Execute(db, "INSERT INTO Documents (DocNumber, RecordDateTime, DepartmentID, ReceiptID) VALUES ('A1', @0, 1, 0)", first)
             Execute(db, "INSERT INTO Documents (DocNumber, RecordDateTime, DepartmentID, ReceiptID) VALUES ('A2', @0, 1, 1)", New Date(2024, 6, 7, 14, 5, 6))
             ' Only document 1 gets an instrument, yet the report is still expected to list LIEN,
             ' so every row in Instruments is reported.
             Execute(db, "INSERT INTO DocInstruments (DocID, InstrumentID) VALUES (1, 1)")
             ' Only document 2 has an image, which gives "Records without Images: 1".
             Execute(db, "INSERT INTO Images (DocID, FileName, PageNumber) VALUES (2, 'A2-0001.tif', 1)")
             ' PartyType 1 is the type counted under Total Grantors.
             Execute(db, "INSERT INTO Parties (DocID, PartyName, PartyType, SortOrder) VALUES (1, 'SMITH', 1, 1)")
             ' The message box has an empty caption, so only the text follows the "|".
             Assert.Equal("|Report Written", MessageOf(Sub() form.BalancingReportToolStripMenuItem.PerformClick()))
             ' The report goes into the txtLog folder, which MainForm makes new for each test.
             Dim report = File.ReadAllLines(Path.Combine(form.txtLog.Text, "BalancingReport.txt"))
             Assert.Contains("Number of Index Records Converted: 2", report)
             ' Dates are formatted with the current culture's short date and long time, joined by
             ' one space.
             Assert.Contains("First Recorded document date and time: " & first.ToShortDateString & " " & first.ToLongTimeString, report)
             Assert.Contains("Records with no receipts: 1", report)
             Assert.Contains("Total Grantors: 1", report)
             Assert.Contains("L         LIEN", report)
             ' Year and per-year count columns have fixed spacing. Document A1 gives 2023 with 1
             ' and A2 gives 2024 with 1.
             Assert.Contains("2023           1", report)
             ' Both documents have DepartmentID 1, so Land shows 2.
             Assert.Contains("       2       Land", report)
             Assert.Contains("Number of Records without Images: 1", report)
             End Sub)
    End Sub

    <Fact>
    Sub BalancingReportOnAnEmptyDatabaseIsWritten()
        OnUi(Sub()
             Dim form = MainForm()
             Assert.Equal("|Report Written", MessageOf(Sub() form.BalancingReportToolStripMenuItem.PerformClick()))
             ' An empty database still produces a full report with zero counts and does not fail.
             Assert.Contains("Number of Index Records Converted: 0", File.ReadAllLines(Path.Combine(form.txtLog.Text, "BalancingReport.txt")))
             End Sub)
    End Sub

    <Fact>
    Sub BalancingReportCountsDocumentsWithoutARecordDate()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             Dim last = New Date(2024, 6, 7, 14, 5, 6)
             ' A1 has no RecordDateTime, so it is NULL.
             Execute(db, "INSERT INTO Documents (DocNumber) VALUES ('A1')")
             Execute(db, "INSERT INTO Documents (DocNumber, RecordDateTime) VALUES ('A2', @0)", last)
             Assert.Equal("|Report Written", MessageOf(Sub() form.BalancingReportToolStripMenuItem.PerformClick()))
             Dim report = File.ReadAllLines(Path.Combine(form.txtLog.Text, "BalancingReport.txt"))
             ' The "Last" line has two spaces after the colon, while the "First" line has one.
             Assert.Contains("Last Recorded document date and time:  " & last.ToShortDateString & " " & last.ToLongTimeString, report)
             ' The year column is blank for the NULL-dated document, but that document is still
             ' counted.
             Assert.Contains("           1", report)
             Assert.Contains("2024           1", report)
             End Sub)
    End Sub

    <Fact>
    Sub AFailedReportClosesItsFileAndResetsTheCursor()
        OnUi(Sub()
             Dim form = MainForm()
             ' Dropping Cities makes one report query fail partway through.
             Execute(form.txtDestDatabase.Text, "DROP TABLE Cities")
             ' PerformClick runs on this thread, so the SqlException reaches the assertion
             ' directly.
             Assert.ThrowsAny(Of SqlClient.SqlException)(Sub() form.BalancingReportToolStripMenuItem.PerformClick())
             ' The wait cursor must be reset even when the report throws.
             Assert.Equal(Cursors.Default, form.Cursor)
             ' The lines written before the failure, including the legals total, must be in the
             ' file, which shows it was flushed and closed.
             Assert.Contains("Total Legals: 0", File.ReadAllLines(Path.Combine(form.txtLog.Text, "BalancingReport.txt")))
             End Sub)
    End Sub

    <Fact>
    Sub DocCountReportListsEachInstrumentCode()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             Dim recorded = New Date(2024, 1, 5, 10, 0, 0)
             Execute(db, "INSERT INTO Instruments (Name, Code) VALUES ('DEED', 'D')")
             Execute(db, "INSERT INTO Documents (DocNumber, RecordDateTime) VALUES ('A1', @0)", recorded)
             Execute(db, "INSERT INTO Documents (DocNumber, RecordDateTime) VALUES ('A2', @0)", recorded.AddDays(3))
             Execute(db, "INSERT INTO DocInstruments (DocID, InstrumentID) VALUES (1, 1)")
             Execute(db, "INSERT INTO DocInstruments (DocID, InstrumentID) VALUES (2, 1)")
             Assert.Equal("|Report Written", MessageOf(Sub() form.DocCountReportToolStripMenuItem.PerformClick()))
             ' One row per instrument code: the code and the earliest and latest record dates
             ' (Date.ToString) are each padded to 26 characters, and the count is right-aligned in
             ' 10. Here D gives Jan 5, Jan 8 and 2.
             Assert.Contains("D".PadRight(26) & recorded.ToString().PadRight(26) & recorded.AddDays(3).ToString().PadRight(26) & "2".PadLeft(10),
                             File.ReadAllLines(Path.Combine(form.txtLog.Text, "DocCountsReport.txt")))
             End Sub)
    End Sub

    <Fact>
    Sub MarriageLicenseReportCountsBothParties()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             Execute(db, "INSERT INTO MarriageLicenses (LicenseNumber) VALUES ('M1')")
             ' Type 1 and type 2 are the two parties counted in separate columns.
             Execute(db, "INSERT INTO MarriageParties (LicenseID, Type) VALUES (1, 1)")
             Execute(db, "INSERT INTO MarriageParties (LicenseID, Type) VALUES (1, 2)")
             Assert.Equal("|Marriage License Report Written", MessageOf(Sub() form.MarriageLicenseReportToolStripMenuItem.PerformClick()))
             ' The row holds the license count and the two party counts, right-aligned in widths
             ' of 14, 18 and 14.
             Assert.Contains("1".PadLeft(14) & "1".PadLeft(18) & "1".PadLeft(14),
                             File.ReadAllLines(Path.Combine(form.txtLog.Text, "MarriageLicenseBalancingReport.txt")))
             End Sub)
    End Sub

    <Fact>
    Sub TitlesReportCountsTitlesAndLiens()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             Dim issued = New Date(2022, 8, 9, 11, 12, 13)
             Execute(db, "INSERT INTO Titles (TitleNumber, IssueDate, Cancelled) VALUES ('T1', @0, 1)", issued)
             ' T2 is issued a year after T1, so T1's date is the earliest, and only T1 is
             ' cancelled.
             Execute(db, "INSERT INTO Titles (TitleNumber, IssueDate, Cancelled) VALUES ('T2', @0, 0)", issued.AddYears(1))
             Execute(db, "INSERT INTO TitleLiens (TitleID) VALUES (1)")
             Assert.Equal("|Titles Balancing Report Written", MessageOf(Sub() form.TitlesReportToolStripMenuItem.PerformClick()))
             ' ReadAllText is used, so the assertions below match substrings instead of whole
             ' lines as in the other reports.
             Dim report = File.ReadAllText(Path.Combine(form.txtLog.Text, "TitlesBalancingReport.txt"))
             Assert.Contains("Number of Titles: 2", report)
             Assert.Contains("Earliest issued title date and time: " & issued.ToShortDateString & " " & issued.ToLongTimeString, report)
             Assert.Contains("Number of cancelled titles: 1", report)
             Assert.Contains("Number of liens for titles: 1", report)
             End Sub)
    End Sub

    <Fact>
    Sub ViewConversionLogListsTheLoggedRows()
        OnUi(Sub()
             Dim form = MainForm()
             ' The test creates the table with the DocNumber and Type columns that the grid cells
             ' are read from.
             Execute(form.txtDestDatabase.Text, "CREATE TABLE ConversionLog ([LogId] int IDENTITY(1,1) NOT NULL, [DocNumber] varchar(50), [Type] varchar(50))")
             Execute(form.txtDestDatabase.Text, "INSERT INTO ConversionLog (DocNumber, Type) VALUES ('A7', 'Truncation')")
             ' The timer inside WhileShown finds the open frmLog, joins its grid rows as
             ' "DocNumber/Type" separated by commas, and closes the form. Exactly one row is
             ' expected.
             Dim listed = WhileShown(Sub() form.ViewConversionLogToolStripMenuItem1.PerformClick(), "frmLog",
                                     Function(log) String.Join(",", CType(log, BraneRa.frmLog).grdLog.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("DocNumber").Value & "/" & r.Cells("Type").Value)))
             Assert.Equal("A7/Truncation", listed)
             End Sub)
    End Sub
End Class
