''' <summary>
''' frmMain.Convert on small export files written here, read back through SqlClient.
''' </summary>
Public Class ConvertTests
    ''' <summary>
    ''' Header of the document export; WriteFile writes every one of these columns, so a row naming
    ''' only a few of them still has the full width, with the rest empty.
    ''' </summary>
    Private Shared ReadOnly InsColumns As String() = (
        "INS_2_NO INS_VOID INS_INSDATE INS_FIDATE INS_FITIME INS_WHONAME INS_WHOADDR1 INS_WHOADDR2 INS_WHOADDR3 " &
        "INS_WHOCITY INS_WHOSTATE INS_WHOZIP INS_WHODATE INS_AB_CD INS_DESC INS_CONSIDER INS_PAGES INS_NOTE INS_REM1 " &
        "INS_REM2 INS_REM3 INS_RECNAME INS_RECCASH INS_RECCHRG INS_RECCUS INS_TRANAME INS_TRACASH INS_TRACHRG INS_TRACUS " &
        "INS_SEQ1YR INS_SEQ2NO INS_EXCD INS_CORPSEAL INS_AC_BOOK INS_AD_PAGE INS_LEGAL1 INS_LEGAL2 INS_LEGAL3 " &
        "INS_TORNAME INS_TORADDR1 INS_TORADDR2 INS_TORADDR3 INS_TORCITY INS_TORSTATE INS_TORZIP INS_TEENAME " &
        "INS_TEEADDR1 INS_TEEADDR2 INS_TEEADDR3 INS_TEECITY INS_TEESTATE INS_TEEZIP INS_SATISBOOK1 INS_SATISBOOK2 " &
        "INS_SATISBOOK3 INS_SATISFPAGE1 INS_SATISFPAGE2 INS_SATISFPAGE3").Split(" "c)

    ''' <summary>
    ''' Writes a text file whose rows are given as "COLUMN=value|COLUMN=value".
    ''' </summary>
    Private Shared Sub WriteFile(path As String, columns As String(), rows As String())
        ' The header row is the comma-joined column names, unquoted, while every data row below it
        ' is quoted.
        Dim lines As New List(Of String) From {String.Join(",", columns)}
        For Each row In rows
            ' Split with a count of 2 keeps any "=" inside a value, so "A=B=C" gives column A the
            ' value "B=C"; naming the same column twice in one row makes ToDictionary throw.
            Dim values = row.Split("|"c).Select(Function(pair) pair.Split({"="c}, 2)).ToDictionary(Function(pair) pair(0), Function(pair) pair(1))
            ' Columns the row does not name are written as "", so the row "INS_2_NO=A1" gives "A1"
            ' followed by one empty quoted value for each remaining column.
            lines.Add(String.Join(",", columns.Select(Function(c) """" & If(values.ContainsKey(c), values(c), "") & """")))
        Next
        File.WriteAllLines(path, lines)
    End Sub

    ''' <summary>
    ''' Only C26INS.txt is written; tests that need an index or another export add it to the
    ''' returned folder themselves.
    ''' </summary>
    Private Shared Function Source(ParamArray insRows() As String) As String
        Dim folder = NewFolder()
        WriteFile(Path.Combine(folder, "C26INS.txt"), InsColumns, insRows)
        Return folder
    End Function

    ''' <summary>
    ''' Checks the given section boxes only, as a user does, and runs Convert on the folder.
    ''' </summary>
    Private Shared Sub RunConvert(form As BraneRa.frmMain, folder As String, ParamArray sections() As CheckBox)
        ' Every check box in grpAreas is set, checked only if it is one of the passed sections, so
        ' a box the form starts with checked cannot add an extra section.
        OnUi(Sub()
                 For Each box In form.grpAreas.Controls.OfType(Of CheckBox)()
                     box.Checked = sections.Contains(box)
                 Next
                 ' Convert reads the source folder from txtSrcFiles, so it is set before the call.
                 form.txtSrcFiles.Text = folder
                 form.Convert()
             End Sub)
    End Sub

    Private Shared Function Rows(db As String, sql As String) As String()
        ' Each row becomes its values joined by "/", and Convert.ToString turns DBNull into "", so
        ' "2/0//" means the last two columns are null or empty.
        Return Query(db, sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join("/", r.ItemArray.Select(Function(v) Convert.ToString(v)))).ToArray()
    End Function

    Private Shared Function LogText(form As BraneRa.frmMain) As String
        ' The log is read from log.txt inside the folder named in txtLog.
        Return File.ReadAllText(Path.Combine(form.txtLog.Text, "log.txt"))
    End Function

    <Fact>
    Sub InstrumentsAreConvertedOncePerName()
        OnUi(Sub()
             Dim form = MainForm()
             Dim folder = NewFolder()
             ' Row X has no description and D2 repeats the name DEED; the expected result keeps
             ' only D and M, logs D2 as a duplicate and logs nothing for X.
             WriteFile(Path.Combine(folder, "C26NAT.txt"), {"NAT_AA_NO", "NAT_DESC"}, {"NAT_AA_NO=D|NAT_DESC=DEED", "NAT_AA_NO=X", "NAT_AA_NO=M|NAT_DESC=MORTGAGE", "NAT_AA_NO=D2|NAT_DESC=DEED"})
             RunConvert(form, folder, form.chkInst)
             Dim db = form.txtDestDatabase.Text
             Assert.Equal({"D/DEED", "M/MORTGAGE"}, Rows(db, "SELECT Code, Name FROM Instruments ORDER BY InstrumentID"))
             Assert.Equal({"Instruments/Duplicate Instrument: DEED (D2)"}, Rows(db, "SELECT ConversionSection, InnerException FROM ConversionLog"))
             End Sub)
    End Sub

    <Fact>
    Sub DocumentsGetTheirReceiptFeesEventsAndInstrument()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             ' Inserted into an empty table, DEED gets InstrumentID 1, which A1 is expected to
             ' link to through INS_AB_CD=D.
             Execute(db, "INSERT INTO Instruments (Name, Code) VALUES ('DEED', 'D')")
             ' A1 pays 10.50 cash plus 5 charge; A2 is void and names an instrument code, Z, that
             ' no instrument has.
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024|INS_FITIME=09:30:00|INS_AB_CD=D|INS_RECCASH=10.50|INS_RECCHRG=5|INS_AC_BOOK=12|INS_AD_PAGE=34",
                                     "INS_2_NO=A2|INS_VOID=1|INS_AB_CD=Z"), form.chkDocs)
             ' The void document gets "V" appended to its number; having no filing date it takes
             ' 1/1/1900, and having no fees it takes receipt 0.
             Assert.Equal({"A1/" & New Date(2024, 1, 5, 9, 30, 0).ToString() & "/1", "A2V/" & New Date(1900, 1, 1).ToString() & "/0"}, Rows(db, "SELECT DocNumber, RecordDateTime, ReceiptID FROM Documents ORDER BY DocID"))
             ' One receipt covers A1, with the amount 10.50 + 5 = 15.50.
             Assert.Equal({"CO000001/15.5000"}, Rows(db, "SELECT ReceiptNumber, Amount FROM Receipts"))
             Assert.Equal({"1/1/1/15.5000"}, Rows(db, "SELECT ReceiptID, DocID, InstrumentID, ChargeTotal FROM ReceiptItems"))
             ' Both transactions hang on receipt item 1: the charge is posted as -15.5 to account
             ' 1 and the cash as 15.5 to account 0.
             Assert.Equal({"1/1/-15.5000/Charge", "0/1/15.5000/Cash"}, Rows(db, "SELECT AccountID, ReceiptItemID, Amount, PaymentType FROM Transactions ORDER BY TransactionID"))
             ' Each converted document, void or not, gets both a Converted and a Created event.
             Assert.Equal({"1/Converted", "1/Created", "2/Converted", "2/Created"}, Rows(db, "SELECT ItemID, Title FROM EventLogs ORDER BY EventLogID"))
             ' The invalid instrument leaves A2 with InstrumentID 0 and empty book and page, while
             ' A1 keeps book 12, page 34.
             Assert.Equal({"1/1/12/34", "2/0//"}, Rows(db, "SELECT DocID, InstrumentID, Book, Page FROM DocInstruments ORDER BY DocID"))
             ' The message holds two spaces because the instrument name shown before the code is
             ' empty.
             Assert.Equal({"2/A2V/This document does not have a valid Instrument:  (Z)"}, Rows(db, "SELECT DocID, DocNumber, InnerException FROM ConversionLog"))
             Assert.Contains("A2V> Invalid record date . Defaulting to 1/1/1900.", LogText(form))
             End Sub)
    End Sub

    <Fact>
    Sub DocumentsWithoutFeesGetNoReceipt()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             ' Cash is 0 and no charge column is given, so the document has nothing to put on a
             ' receipt.
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024|INS_RECCASH=0"), form.chkDocs)
             Assert.Equal({"A1/0"}, Rows(db, "SELECT DocNumber, ReceiptID FROM Documents"))
             ' Summing the three counts asserts that none of the receipt tables gets a row.
             Assert.Equal(0L, Scalar(db, "SELECT COUNT(*) FROM Receipts") + Scalar(db, "SELECT COUNT(*) FROM ReceiptItems") + Scalar(db, "SELECT COUNT(*) FROM Transactions"))
             End Sub)
    End Sub

    <Fact>
    Sub AnOverLongReturnNameIsCutAndLogged()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             ' The name is 45 + 10 = 55 characters, five more than the 50 that are kept.
             Dim name = New String("N"c, 45) & "OVERFLOW01"
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024|INS_WHONAME=" & name), form.chkDocs)
             Assert.Equal({name.Substring(0, 50)}, Rows(db, "SELECT ReturnTo FROM Documents"))
             ' The truncation entry keeps both the 50-character value that was stored and the full
             ' 55-character original.
             Assert.Equal({"Documents/A1/Truncation/" & name.Substring(0, 50) & "/" & name}, Rows(db, "SELECT ConversionSection, DocNumber, Type, NewValue, OriginalValue FROM ConversionLog WHERE Type = 'Truncation'"))
             End Sub)
    End Sub

    <Fact>
    Sub DocumentsTakeTheDepartmentTypedOnTheForm()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             ' Land is inserted third and so gets DepartmentID 3; the document is expected to take
             ' the department by the name typed in cboDepartments, not by its position.
             Execute(db, "INSERT INTO Departments (DeptName) VALUES ('Probate')")
             Execute(db, "INSERT INTO Departments (DeptName) VALUES ('Civil')")
             Execute(db, "INSERT INTO Departments (DeptName) VALUES ('Land')")
             form.cboDepartments.Text = "Land"
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024"), form.chkDocs)
             Assert.Equal(3L, Scalar(db, "SELECT DepartmentID FROM Documents"))
             ' The report is run through its menu item, the way a user starts it.
             MessageOf(Sub() form.BalancingReportToolStripMenuItem.PerformClick())
             ' The report line pairs the count of converted documents, 1, with the department
             ' name.
             Assert.Contains("       1       Land", File.ReadAllLines(Path.Combine(form.txtLog.Text, "BalancingReport.txt")))
             End Sub)
    End Sub

    <Fact>
    Sub LegalsJoinTheThreeLegalLinesOfTheirDocument()
        OnUi(Sub()
             Dim form = MainForm()
             ' The double space in LEGAL1 is expected to collapse to one, and the empty LEGAL2 is
             ' left out rather than leaving a blank line between LEGAL1 and LEGAL3.
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024|INS_LEGAL1=LOT 1  BLOCK 2|INS_LEGAL3=SMITH ADDN"), form.chkDocs, form.chkLegal)
             Assert.Equal({"1/LOT 1 BLOCK 2" & Environment.NewLine & "SMITH ADDN"}, Rows(form.txtDestDatabase.Text, "SELECT DocID, Notes FROM Legals"))
             End Sub)
    End Sub

    <Fact>
    Sub PartiesAreGrantorAndGranteeWithTheirAddresses()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             ' The INS_TOR columns describe the grantor and the INS_TEE columns the grantee; the
             ' grantee has only a city.
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024|INS_TORNAME=SMITH JOHN|INS_TORADDR1=1 MAIN|INS_TORADDR2=APT 2|INS_TORADDR3=REAR|INS_TORCITY=AUSTIN|INS_TORSTATE=TX|INS_TORZIP=78701|INS_TEENAME=DOE JANE|INS_TEECITY=WACO"),
                        form.chkDocs, form.chkNames)
             ' The grantor is expected as PartyType 1 and the grantee as PartyType 2, each with
             ' SortOrder 1.
             Assert.Equal({"1/1/SMITH JOHN/1/1", "2/1/DOE JANE/2/1"}, Rows(db, "SELECT PartyID, DocID, PartyName, PartyType, SortOrder FROM Parties ORDER BY PartyID"))
             Assert.Equal({"1/1 MAIN/APT 2 REAR/AUSTIN/TX/78701", "2///WACO//"}, Rows(db, "SELECT PartyID, Address1, Address2, City, State, Zip FROM PartyAddresses ORDER BY PartyID"))
             End Sub)
    End Sub

    <Fact>
    Sub PartiesOfAMissingDocumentAreLogged()
        OnUi(Sub()
             Dim form = MainForm()
             ' Only the names section runs, so no Documents row exists for Q9 to attach the party
             ' to.
             RunConvert(form, Source("INS_2_NO=Q9|INS_TORNAME=SMITH"), form.chkNames)
             Assert.Equal({"Parties/Q9/Parent record not found"}, Rows(form.txtDestDatabase.Text, "SELECT ConversionSection, DocNumber, Type FROM ConversionLog"))
             Assert.Contains("No document found for Q9", LogText(form))
             End Sub)
    End Sub

    <Fact>
    Sub RelatedDocsTakeEachOfTheThreeBooks()
        OnUi(Sub()
             Dim form = MainForm()
             ' Each of the three book and page pairs is expected to become its own RelatedDocs row
             ' on document 1, in order.
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024|INS_SATISBOOK1=B1|INS_SATISFPAGE1=P1|INS_SATISBOOK2=B2|INS_SATISFPAGE2=P2|INS_SATISBOOK3=B3|INS_SATISFPAGE3=P3"),
                        form.chkDocs, form.chkRelated)
             Assert.Equal({"1/B1/P1", "1/B2/P2", "1/B3/P3"}, Rows(form.txtDestDatabase.Text, "SELECT DocID, RelatedBook, RelatedPage FROM RelatedDocs ORDER BY RelatedID"))
             End Sub)
    End Sub

    <Fact>
    Sub LegalsAndRelatedDocsLogAMissingDocumentUnderTheirSection()
        OnUi(Sub()
             Dim form = MainForm()
             ' Neither section finds a document for Q9, and each logs the miss under its own
             ' section name.
             RunConvert(form, Source("INS_2_NO=Q9|INS_LEGAL1=LOT 1|INS_SATISBOOK1=B1"), form.chkLegal, form.chkRelated)
             Assert.Equal({"Legals/Q9", "Related/Q9"}, Rows(form.txtDestDatabase.Text, "SELECT ConversionSection, DocNumber FROM ConversionLog ORDER BY LogId"))
             End Sub)
    End Sub

    <Fact>
    Sub QueuedLogEntriesAreStoredUnderTheWritersSection()
        ' No form is used here; only the ConversionLog table is created, and the data controller
        ' is pointed at this database.
        Dim db = NewDatabase()
        Execute(db, "CREATE TABLE ConversionLog ([LogId] int IDENTITY(1,1) NOT NULL, [DocNumber] varchar(50), [ConversionSection] varchar(50), [Type] varchar(50), [EventTime] datetime, " &
                "[Comment] varchar(255), [OriginalValue] varchar(MAX), [NewValue] varchar(MAX), [Exception] varchar(MAX), [InnerException] varchar(MAX), [DocID] int)")
        ConversionStorage.DataController.CreateConnectionString(ServerName, db)
        Dim writer As New BraneRa.ConversionLogWriter(BraneRa.GlobalMethods.ConversionSections.Legals)
        ' The first two entries carry DocID 0; the third names DocID 3 and an original and a new
        ' value.
        writer.LogError(0, "A1", "no lot", "Warning")
        writer.LogError(0, "A1", "bad block", "Exception", "Input string was not in a correct format.")
        writer.LogError(3, "A1", "cut", "LOT 1  BLOCK 2", "LOT 1 BLOCK 2", "Truncation")
        ' Logging only queues the entries; nothing reaches the table before WriteErrors.
        Assert.Equal(0L, Scalar(db, "SELECT COUNT(*) FROM ConversionLog"))
        ' WriteErrors(7) stores queue order, gives 7 to the entries that carried 0 and leaves the
        ' one that carried 3 as it is.
        writer.WriteErrors(7)
        ' The message is stored in InnerException, and the fifth argument of the second call ends
        ' up in Exception.
        Assert.Equal({"7/Legals/no lot/Warning///", "7/Legals/bad block/Exception/Input string was not in a correct format.//", "3/Legals/cut/Truncation//LOT 1  BLOCK 2/LOT 1 BLOCK 2"},
                     Rows(db, "SELECT DocID, ConversionSection, InnerException, Type, Exception, OriginalValue, NewValue FROM ConversionLog ORDER BY LogId"))
    End Sub

    <Fact>
    Sub ImagesArePlacedByDepartmentAndRecordDate()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             Dim images = NewFolder()
             Directory.CreateDirectory(Path.Combine(images, "scans"))
             File.WriteAllText(Path.Combine(images, "a1p1.tif"), "page 1")
             ' The second page sits in a subfolder, which the run is expected to reach with
             ' chkSearch checked.
             File.WriteAllText(Path.Combine(images, "scans", "a1p2.tif"), "page 2")
             Dim folder = Source("INS_2_NO=A1|INS_FIDATE=01/05/2024")
             ' gone.tif is never written, and Q9 has no document in the export.
             WriteFile(Path.Combine(folder, "index.txt"), {"Document#", "Image location 1", "Image location 2", "Image location 3"},
                       {"Document#=A1|Image location 1=a1p1.tif|Image location 2=a1p2.tif|Image location 3=gone.tif", "Document#=Q9|Image location 1=a1p1.tif"})
             form.cboDepartments.Text = "Land"
             form.txtDataFile.Text = "index.txt"
             form.txtSrcImages.Text = images
             ' With radCopy checked, the source file must still exist after the run, as checked
             ' below.
             form.radCopy.Checked = True
             form.chkSearch.Checked = True
             RunConvert(form, folder, form.chkDocs, form.chkImages)
             Dim day = New Date(2024, 1, 5)
             ' The backslashes in the format string are escaped, so 5 January 2024 gives
             ' "Land\2024\Jan\05" under an English culture; the month abbreviation follows the
             ' current culture.
             Dim relative = "Land\" & day.ToString("yyyy\\MMM\\dd")
             Dim placed = Path.Combine(images, "Land", day.ToString("yyyy"), day.ToString("MMM"), day.ToString("dd"))
             Assert.Equal("page 1", File.ReadAllText(Path.Combine(placed, "A1-0001.tif")))
             Assert.Equal("page 2", File.ReadAllText(Path.Combine(placed, "A1-0002.tif")))
             Assert.True(File.Exists(Path.Combine(images, "a1p1.tif")))
             ' The missing gone.tif still gets an Images row as page 3, A1-0003.tif, and its name
             ' is written to the log.
             Assert.Equal({"1/A1-0001.tif/1/" & relative, "1/A1-0002.tif/2/" & relative, "1/A1-0003.tif/3/" & relative},
                          Rows(db, "SELECT DocID, FileName, PageNumber, RelativePath FROM Images ORDER BY ImageID"))
             Assert.Contains("gone.tif", LogText(form))
             ' The index row for Q9 has no matching document and is logged under Images.
             Assert.Equal({"Images/Q9"}, Rows(db, "SELECT ConversionSection, DocNumber FROM ConversionLog WHERE ConversionSection = 'Images'"))
             End Sub)
    End Sub

    <Fact>
    Sub TheFirstRunSetsUpTheLogAndEndsWithTheFormEnabled()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             RunConvert(form, Source("INS_2_NO=A1|INS_FIDATE=01/05/2024"), form.chkDocs)
             ' The run is expected to create the ConversionKey and ConversionLog tables and to set
             ' conversion_data_enabled to yes.
             Assert.Equal({"ConversionKey", "ConversionLog"}, Rows(db, "SELECT table_name FROM information_schema.tables WHERE table_name LIKE 'Conversion%' ORDER BY table_name"))
             Assert.Equal({"conversion_data_enabled/yes"}, Rows(db, "SELECT OptionKey, OptionValue FROM Options"))
             ' (?s) lets "." match line breaks, so the three markers must appear in this order
             ' anywhere across the whole log.
             Assert.Matches("(?s)^Begin conversion \[.*Converting documents\.\.\..*End conversion \[", LogText(form))
             Assert.Equal("Conversion complete!", form.lblStatus.Text)
             Assert.True(form.btnConvert.Enabled)
             End Sub)
    End Sub

    <Fact>
    Sub AFolderWithoutTheDocumentFileEndsTheRunWithTheLogClosedAndTheFormEnabled()
        OnUi(Sub()
             Dim form = MainForm()
             ' The folder has no C26INS.txt, and the ODBC error is expected to reach the caller of
             ' Convert.
             Assert.Throws(Of Odbc.OdbcException)(Sub() RunConvert(form, NewFolder(), form.chkDocs))
             ' The log must end right after "Converting documents...", with no End line, yet the
             ' Convert button must be enabled again.
             Assert.EndsWith("Converting documents..." & Environment.NewLine, LogText(form))
             Assert.True(form.btnConvert.Enabled)
             End Sub)
    End Sub

    <Fact>
    Sub ImagesOfADocumentWithoutARecordDateAreStored()
        OnUi(Sub()
             Dim form = MainForm()
             Dim db = form.txtDestDatabase.Text
             ' The document is inserted directly, so it has no RecordDateTime.
             Execute(db, "INSERT INTO Documents (DocNumber) VALUES ('A1')")
             ' With no rows given, C26INS.txt holds only its header.
             Dim folder = Source()
             WriteFile(Path.Combine(folder, "index.txt"), {"Document#", "Image location 1"}, {"Document#=A1|Image location 1=gone.tif"})
             form.txtDataFile.Text = "index.txt"
             ' The image folder is new and empty, so gone.tif cannot be found, yet an Images row
             ' is still expected for document 1.
             form.txtSrcImages.Text = NewFolder()
             RunConvert(form, folder, form.chkImages)
             Assert.Equal({"1/A1-0001.tif"}, Rows(db, "SELECT DocID, FileName FROM Images"))
             End Sub)
    End Sub
End Class
