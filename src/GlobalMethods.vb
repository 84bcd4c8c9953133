' Shared helpers for a data conversion run: connection-string templates, a lazily built OLE DB
' connection, scalar lookups that turn a name, code or id into a destination value, text and date
' normalizers, a throttled status label and plain-text balancing reports. Most lookups build one
' SqlCommand on the caller's open connection, run ExecuteScalar, and turn a missing row or NULL
' into 0 or an empty string, so callers test for 0 instead of catching. The Insert wrappers hand
' domain objects to ConversionStorage.DataController and log any failure through
' ConversionLogWriter or WriteConversionLog instead of rethrowing, so a run continues past a bad
' record. The report routines share the module-level report file and writer: each opens its own
' file, writes through WriteReportEntry and closes the writer in Finally.
Imports System.Data.SqlClient
Imports System.IO
Imports ConversionStorage.Domain

''' <summary>
''' Members are reachable anywhere in the program without qualification, and the module-level fields
''' below keep their values for the life of the process.
''' </summary>
Public Module GlobalMethods

#Region "Connection strings"

    ''' <summary>
    ''' OLE DB template for SQL Server with Windows authentication; SharedConnection replaces the
    ''' [database] and [server] tokens with the values read from the main form.
    ''' </summary>
    Public Const SQL_CONSTR = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
    ''' <summary>
    ''' Same target in SqlClient syntax with the same tokens; SqlConnection accepts no Provider
    ''' keyword, so SQL_CONSTR cannot be given to it and this form is needed for SqlClient.
    ''' </summary>
    Public Const SQLCLIENT_CONSTR = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
    ''' <summary>
    ''' File-database templates; the backslash between [FilePath] and [Database] is already in the
    ''' string, so a path that ends in a separator gives a doubled one.
    ''' </summary>
    Public Const JET_CONSTR = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=[FilePath]\[Database];"
    Public Const ACE_CONSTR = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=[FilePath]\[Database];Persist Security Info=False;"
    ''' <summary>
    ''' ODBC text-driver prefix that ends at dbq=, so callers append the folder themselves;
    ''' TEXT_CONSTREX instead carries a [path] token and sets HDR=YES so the first line of a file
    ''' supplies column names.
    ''' </summary>
    Public Const TEXT_CONSTR As String = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq="
    Public Const TEXT_CONSTREX As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};dbq=[path];Extended properties='text;HDR=YES;IMEX=1'"
    ''' <summary>
    ''' ODBC prefix ending at Dbq=, completed by appending a directory.
    ''' </summary>
    Public Const VFP_CONSTR As String = "Driver={Microsoft dBASE Driver (*.dbf)};DriverID=277;Dbq="
    Public Const VFP_OLEDB_CONSTR = "Provider=vfpoledb;Data Source=C:\MyDataDirectory\;Collating Sequence=general;"
    ''' <summary>
    ''' Uses a full connect descriptor instead of a named alias, so no client-side name lookup is
    ''' needed; the [server], [database] and [password] tokens must be replaced before the string is
    ''' used.
    ''' </summary>
    Public Const ORCL_CONSTR = "Data Source=(DESCRIPTION=(ADDRESS_LIST=(ADDRESS=(PROTOCOL=TCP)(HOST=[server])(PORT=1521)))(CONNECT_DATA=(SERVER=DEDICATED)(SERVICE_NAME=[database])));User Id=RECORDER;Password=[password];"
    Public Const DSN_CONSTR As String = "DSN=RECO;Uid=RECORDER;Pwd=[password];"

    ''' <summary>
    ''' When True, each read of SharedConnection reopens the connection if it is closed; when False
    ''' the connection is handed back in whatever state it is in.
    ''' </summary>
    Public ConnectedToDB As Boolean

    ''' <summary>
    ''' Read from the form once, when the module's fields are first initialized; later edits to the
    ''' text boxes do not reach these values. The server comes from the source box and the database
    ''' from the destination box.
    ''' </summary>
    Dim sSvr As String = frmMain.txtSrcServer.Text
    Dim sDb As String = frmMain.txtDestDatabase.Text
    Dim sSharedConStr As String = String.Empty
    ''' <summary>
    ''' Backing field for SharedConnection; created on the first read and kept for the rest of the
    ''' process.
    ''' </summary>
    Dim _sharedConnection As OleDb.OleDbConnection

    ''' <summary>
    ''' Every read returns the same connection object, so all callers share its open or closed
    ''' state; closing it in one place closes it for every other user of the property.
    ''' </summary>
    Public ReadOnly Property SharedConnection As OleDb.OleDbConnection
        Get
            ' Made on first use: where OLE DB is missing, only the callers of this property fail.
            If _sharedConnection Is Nothing Then _sharedConnection = New OleDb.OleDbConnection
            ' The connection string is rebuilt only when both values are present; otherwise the
            ' connection keeps the string it already had, which is empty on first use.
            If Not String.IsNullOrEmpty(sSvr) AndAlso Not String.IsNullOrEmpty(sDb) Then
                ' The database token is replaced first, then the server: server X and database Y
                ' give a string ending in Initial Catalog=Y;Data Source=X;.
                sSharedConStr = Replace(Replace(SQL_CONSTR, "[database]", sDb), "[server]", sSvr)
                _sharedConnection.ConnectionString = sSharedConStr
            End If
            ' Only a connection whose State is exactly Closed is reopened; any other state is
            ' returned unchanged.
            If ConnectedToDB AndAlso (_sharedConnection IsNot Nothing) AndAlso (_sharedConnection.State = ConnectionState.Closed) Then
                _sharedConnection.Open()
                Debug.WriteLine("Reopening connection!")
            End If
            Return _sharedConnection
        End Get
    End Property

#End Region

#Region "Global Enumerations"

    ''' <summary>
    ''' Names the part of the conversion a log entry belongs to; InsertDocument passes its ToString
    ''' text, for example Documents, and the other Insert wrappers pass the value itself to
    ''' ConversionLogWriter.LogError.
    ''' </summary>
    Public Enum ConversionSections
        Customers
        Documents
        Images
        Instruments
        Lookups
        Legals
        Marriage
        Parties
        Related
        Titles
    End Enum

#End Region

    ''' <summary>
    ''' Pattern shared by the scalar lookups that follow: one command on the caller's connection,
    ''' which must already be open, takes the first column of the first row. Appending an empty
    ''' string turns Nothing (no row) and DBNull (NULL column) into empty text, which Val reads as
    ''' 0, so 0 means not found. Here a DocumentID text maps to a DocID in ConversionKey.
    ''' </summary>
    Function GetKeyId(ByVal con As SqlConnection, ByVal doc As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        ' Text arguments go through SqlSafe so an embedded quote is doubled and the literal stays
        ' closed; numeric arguments in the other lookups are concatenated as they are.
        Dim sSql = "SELECT DocID FROM ConversionKey WHERE DocumentID = '" & SqlSafe(doc) & "'"
        cmd.CommandText = sSql
        ' Val returns a Double that is narrowed to Integer on return, and it reads only leading
        ' digits, so a value of 42abc would give 42.
        GetKeyId = Val(cmd.ExecuteScalar & "")
        ' Dispose runs only when ExecuteScalar succeeds; an exception from the query goes straight
        ' to the caller.
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Matches on DocNumber alone; when the same number exists in several departments,
    ''' ExecuteScalar returns the DocID from whichever matching row the server sends first. The
    ''' overload below narrows by department.
    ''' </summary>
    Function GetDocID(ByVal con As SqlConnection, ByVal DocNum As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DocID FROM Documents WHERE DocNumber = '" & SqlSafe(DocNum) & "'"
        cmd.CommandText = sSql
        GetDocID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Department-qualified form; dept is an integer and is concatenated without quotes.
    ''' </summary>
    Function GetDocID(ByVal con As SqlConnection, ByVal DocNum As String, ByVal dept As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DocID FROM Documents WHERE DocNumber = '" & SqlSafe(DocNum) & "' AND DepartmentID = " & dept
        cmd.CommandText = sSql
        GetDocID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Reverse direction: from a DocID to its DepartmentID, 0 for an unknown id.
    ''' </summary>
    Function GetDocDepartment(ByVal con As SqlConnection, ByVal id As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DepartmentID FROM Documents WHERE DocID = " & id
        cmd.CommandText = sSql
        GetDocDepartment = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Receipt number text to ReceiptID, 0 when no receipt has that number.
    ''' </summary>
    Function GetReceiptID(ByVal con As SqlConnection, ByVal RecNum As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT ReceiptID FROM Receipts WHERE ReceiptNumber = '" & SqlSafe(RecNum) & "' "
        cmd.CommandText = sSql
        GetReceiptID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' License number to LicenseID in MarriageLicenses, 0 when unknown.
    ''' </summary>
    Function GetLicenceID(ByVal con As SqlConnection, ByVal num As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT LicenseID FROM MarriageLicenses WHERE LicenseNumber = '" & SqlSafe(num) & "' "
        cmd.CommandText = sSql
        GetLicenceID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Same match as GetLicenceID, but returns the DocID stored on that license row, which ties a
    ''' license to its document.
    ''' </summary>
    Function GetMLDocID(ByVal con As SqlConnection, ByVal num As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DocID FROM MarriageLicenses WHERE LicenseNumber = '" & SqlSafe(num) & "'"
        cmd.CommandText = sSql
        GetMLDocID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' type selects which of a license's parties is wanted; the marriage balance report treats 1
    ''' and 2 as the two party slots. Only one PartyID comes back even if several rows share the
    ''' type.
    ''' </summary>
    Function GetMarriagePartyID(ByVal con As SqlConnection, ByVal lic As Integer, ByVal type As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT PartyID FROM MarriageParties WHERE LicenseId = " & lic & " AND Type = " & type
        cmd.CommandText = sSql
        GetMarriagePartyID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Reads the ReceiptID stored on a document row; 0 covers an unknown document as well as one
    ''' whose ReceiptID is 0 or NULL, and DoConversionReport counts ReceiptID = 0 rows as records
    ''' with no receipt.
    ''' </summary>
    Function GetReceiptIdFromDocument(ByVal con As SqlConnection, ByVal docid As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT ReceiptID FROM Documents WHERE DocID = " & docid
        cmd.CommandText = sSql
        GetReceiptIdFromDocument = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Returns a single ReceiptItemID; when a receipt has several items, only the first row the
    ''' server returns is seen.
    ''' </summary>
    Function GetReceiptItemID(ByVal con As SqlConnection, ByVal rcpt As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT ReceiptItemID FROM ReceiptItems WHERE ReceiptID = " & rcpt
        cmd.CommandText = sSql
        GetReceiptItemID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Book type name to BookTypeID, 0 when the name is not listed.
    ''' </summary>
    Function GetBookTypeID(ByVal con As SqlConnection, ByVal Book As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT BookTypeID FROM BookTypes WHERE TypeName = '" & SqlSafe(Book) & "'"
        cmd.CommandText = sSql
        GetBookTypeID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Matches the instrument Code; GetInstID below matches the Name column instead, so the same
    ''' text can give different ids in the two.
    ''' </summary>
    Function GetInstIDByCode(ByVal con As SqlConnection, ByVal Inst As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT InstrumentID FROM Instruments WHERE Code = '" & SqlSafe(Inst) & "'"
        cmd.CommandText = sSql
        GetInstIDByCode = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Instrument name to InstrumentID, 0 when no instrument has that name.
    ''' </summary>
    Function GetInstID(ByVal con As SqlConnection, ByVal Inst As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT InstrumentID FROM Instruments WHERE Name = '" & SqlSafe(Inst) & "'"
        cmd.CommandText = sSql
        GetInstID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' First instrument linked to the document through DocInstruments; a document with several
    ''' instruments yields only one of them.
    ''' </summary>
    Function GetInstIDFromDoc(ByVal con As SqlConnection, ByVal doc As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT InstrumentID FROM DocInstruments WHERE DocID = " & doc
        cmd.CommandText = sSql
        GetInstIDFromDoc = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Fee structure name to FeeStructureID, 0 when unknown.
    ''' </summary>
    Function GetFeeStructureID(ByVal con As SqlConnection, ByVal fee As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT FeeStructureID FROM FeeStructures WHERE [Name] = '" & SqlSafe(fee) & "'"
        cmd.CommandText = sSql
        GetFeeStructureID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Same query as the department-qualified GetDocID, but over an OLE DB connection, so it can
    ''' run on SharedConnection.
    ''' </summary>
    Function GetTitlesDocID(ByVal con As OleDb.OleDbConnection, ByVal DocNum As String, ByVal dept As Integer) As Integer
        Dim cmd As New OleDb.OleDbCommand
        cmd.Connection = con
        Dim sSql = "SELECT DocID FROM Documents WHERE DocNumber = '" & SqlSafe(DocNum) & "' AND DepartmentID = " & dept
        cmd.CommandText = sSql
        GetTitlesDocID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Tries the exact instrument name first; only when that gives 0 does it fall back to any name
    ''' starting with MARR, taking the first match the server returns.
    ''' </summary>
    Function GetMarriageLicInstrument(ByVal con As SqlConnection) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT InstrumentID FROM Instruments WHERE Name = 'MAR LIC'"
        cmd.CommandText = sSql
        GetMarriageLicInstrument = Val(cmd.ExecuteScalar & "")
        If GetMarriageLicInstrument = 0 Then
            sSql = "SELECT InstrumentID FROM Instruments WHERE Name LIKE 'MARR%'"
            cmd.CommandText = sSql
            GetMarriageLicInstrument = Val(cmd.ExecuteScalar & String.Empty)
        End If

        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Department name to DeptID, 0 when unknown.
    ''' </summary>
    Function GetDepartmentID(ByVal con As SqlConnection, ByVal Dept As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DeptID FROM Departments WHERE DeptName = '" & SqlSafe(Dept) & "'"
        cmd.CommandText = sSql
        GetDepartmentID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' User name to UserID, 0 when unknown.
    ''' </summary>
    Function GetUserID(ByVal con As SqlConnection, ByVal user As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT UserID FROM Users WHERE UserName = '" & SqlSafe(user) & "'"
        cmd.CommandText = sSql
        GetUserID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Reads the CreatorID stored on a document; 0 for an unknown document or a NULL creator.
    ''' </summary>
    Function GetCreatorID(ByVal con As SqlConnection, ByVal docid As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT CreatorID FROM Documents WHERE DocID = " & docid
        cmd.CommandText = sSql
        GetCreatorID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Customer name to CustomerID, 0 when unknown.
    ''' </summary>
    Function GetCustomerID(ByVal con As SqlConnection, ByVal customer As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT CustomerID FROM Customers WHERE [Name] = '" & SqlSafe(customer) & "'"
        cmd.CommandText = sSql
        GetCustomerID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' City name to CityID; GetCityIDByCode below matches the CityCode column instead.
    ''' </summary>
    Function GetCityID(ByVal con As SqlConnection, ByVal City As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT CityID FROM Cities WHERE CityName = '" & SqlSafe(City) & "'"
        cmd.CommandText = sSql
        GetCityID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    Function GetCityIDByCode(ByVal con As SqlConnection, ByVal code As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT CityID FROM Cities WHERE CityCode = '" & SqlSafe(code) & "'"
        cmd.CommandText = sSql
        GetCityIDByCode = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Subdivision name to SubdivisionID; GetSubIDByCode below matches SubCode instead.
    ''' </summary>
    Function GetSubID(ByVal con As SqlConnection, ByVal sSub As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT SubdivisionID FROM Subdivisions WHERE SubdivisionName = '" & SqlSafe(sSub) & "'"
        cmd.CommandText = sSql
        GetSubID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    Function GetSubIDByCode(ByVal con As SqlConnection, ByVal code As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT SubdivisionID FROM Subdivisions WHERE SubCode = '" & SqlSafe(code) & "'"
        cmd.CommandText = sSql
        GetSubIDByCode = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Restricted to PartyType 2, so only that party type's row at the given SortOrder is found;
    ''' DoConversionReport reports PartyType 2 as grantees.
    ''' </summary>
    Function GetPartyID(ByVal con As SqlConnection, ByVal doc As Integer, ByVal sort As Integer) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT PartyID FROM Parties WHERE DocID = " & doc & " AND SortOrder = " & sort & " AND PartyType = 2"
        cmd.CommandText = sSql
        GetPartyID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Input length picks the column: exactly two characters search Abbreviation, anything else
    ''' searches Name. st must not be Nothing, since its Length is read before SqlSafe sees it.
    ''' </summary>
    Function GetStateID(ByVal con As SqlConnection, ByVal st As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql As String
        If st.Length = 2 Then
            sSql = "SELECT StateID FROM States WHERE [Abbreviation] = '" & SqlSafe(st) & "'"
        Else
            sSql = "SELECT StateID FROM States WHERE [Name] = '" & SqlSafe(st) & "'"
        End If
        cmd.CommandText = sSql
        GetStateID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Race text to RaceID in MarriageRaces, 0 when unknown.
    ''' </summary>
    Function GetRaceID(ByVal con As SqlConnection, ByVal race As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT RaceID FROM MarriageRaces WHERE [Race] = '" & SqlSafe(race) & "'"
        cmd.CommandText = sSql
        GetRaceID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' End-reason text to ReasonID in MarriageEndReasons, 0 when unknown.
    ''' </summary>
    Function GetEndReasonID(ByVal con As SqlConnection, ByVal status As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT ReasonID FROM MarriageEndReasons WHERE [Reason] = '" & SqlSafe(status) & "'"
        cmd.CommandText = sSql
        GetEndReasonID = Val(cmd.ExecuteScalar & "")
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' The text lookups append String.Empty as the numeric ones do, so an unknown id gives an empty
    ''' string rather than Nothing.
    ''' </summary>
    Function GetDeptName(ByVal con As SqlConnection, ByVal id As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DeptName FROM Departments WHERE DeptID = " & id
        cmd.CommandText = sSql
        GetDeptName = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' DocID to DocNumber, empty when the document is not found.
    ''' </summary>
    Function GetDocNumber(ByVal con As SqlConnection, ByVal id As Integer, ByVal dept As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT DocNumber FROM Documents WHERE DocID = " & id
        cmd.CommandText = sSql
        GetDocNumber = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' COUNT always yields one row, so this is 0 only when Receipts is empty.
    ''' </summary>
    Function GetReceiptCount(ByVal con As SqlConnection) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT COUNT(ReceiptID) FROM Receipts"
        cmd.CommandText = sSql
        GetReceiptCount = Val(cmd.ExecuteScalar & String.Empty)
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Unlike the other lookups, the result stays a nullable Date, so a missing record time is kept
    ''' apart from a real value instead of becoming 0.
    ''' </summary>
    Function GetRecordDate(ByVal con As SqlConnection, ByVal docid As Integer) As Date?
        Dim cmd As New SqlCommand
        cmd.Connection = con

        Dim sSql = "SELECT RecordDateTime FROM Documents WHERE DocID = " & docid
        cmd.CommandText = sSql

        Dim dateObject = cmd.ExecuteScalar()
        Dim dbDate As Date? = Nothing
        ' No matching row gives Nothing and a NULL date gives DBNull; the result then stays empty.
        If dateObject Is Nothing OrElse IsDBNull(dateObject) Then
            dbDate = Nothing
        Else
            ' ExecuteScalar hands back a boxed Date, and unboxing it into Date? of the same
            ' underlying type is allowed by DirectCast.
            dbDate = DirectCast(dateObject, Date?)
        End If

        cmd.Dispose()

        Return dbDate
    End Function

    ''' <summary>
    ''' Reads the FileNumber text on a document; empty for an unknown document or a NULL value.
    ''' </summary>
    Function GetFileNumber(ByVal con As SqlConnection, ByVal docID As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT FileNumber FROM Documents WHERE DocID = " & docID
        cmd.CommandText = sSql
        GetFileNumber = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Reads UCCDesc on a document; empty for an unknown document or a NULL value.
    ''' </summary>
    Function GetUCCDesc(ByVal con As SqlConnection, ByVal docID As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT UCCDesc FROM Documents WHERE DocID = " & docID
        cmd.CommandText = sSql
        Dim returnVal As String = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
        Return returnVal
    End Function

    ''' <summary>
    ''' Val parses the text form of the Consideration column and its Double result widens to the
    ''' Decimal return; no row or NULL gives 0.
    ''' </summary>
    Function GetConsideration(ByVal con As SqlConnection, ByVal docID As Integer) As Decimal
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT Consideration FROM Documents WHERE DocID = " & docID
        cmd.CommandText = sSql
        GetConsideration = Val(cmd.ExecuteScalar & String.Empty)
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Accepts only dates whose year is 1801 to 2099, since both bounds are strict; an out-of-range
    ''' year is logged on the main form with the document number and field name. A string IsDate
    ''' rejects skips both branches, so the function returns its default False without a log entry.
    ''' </summary>
    Function IsDateValid(ByVal docNo As String, ByVal dt As String, ByVal fld As String) As Boolean
        If IsDate(dt) Then
            ' A year of 1800 fails and is logged, 2099 passes. And does not short-circuit, so
            ' DateValue parses the string twice.
            If Year(DateValue(dt)) > 1800 And Year(DateValue(dt)) < 2100 Then
                Return True
            Else
                frmMain.WriteLogEntry(docNo & "> Invalid " & fld & ": " & dt)
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Loads every row of the CCAXREP.txt source through a data adapter and scans it in memory for
    ''' the municipality code, stopping at the first match.
    ''' </summary>
    Function GetCityName(ByVal con As SqlConnection, ByVal code As String) As String
        Dim cmd As New SqlCommand
        Dim cmdr As New SqlDataAdapter
        Dim dt As New DataTable
        cmd.Connection = con
        Dim sSQL As String = "SELECT * FROM CCAXREP.txt"
        cmd.CommandText = SqlSafe(sSQL)
        cmdr.SelectCommand = cmd
        cmdr.Fill(dt)
        For Each row As DataRow In dt.Rows
            ' Each non-matching row resets the result to empty, so a description survives only
            ' when the loop exits on a match.
            If row("Municipality Code") = code Then
                GetCityName = row("Municipality Description") & ""
                Exit For
            Else
                GetCityName = ""
            End If
        Next
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Full state name to its Abbreviation; empty when the name is not listed.
    ''' </summary>
    Function GetStateAbbrev(ByVal con As SqlConnection, ByVal st As String) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT Abbreviation FROM States WHERE [Name] = '" & SqlSafe(st) & "'"
        cmd.CommandText = sSql
        GetStateAbbrev = cmd.ExecuteScalar & ""
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' ZIP text to the State stored in ZipCodes; empty when the ZIP is unknown.
    ''' </summary>
    Function GetStateFromZip(ByVal con As SqlConnection, ByVal zip As String) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT State FROM ZipCodes WHERE Zip = '" & SqlSafe(zip) & "'"
        cmd.CommandText = sSql
        GetStateFromZip = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' ZIP text to the City stored in ZipCodes; empty when the ZIP is unknown.
    ''' </summary>
    Function GetCityFromZip(ByVal con As SqlConnection, ByVal zip As String) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT City FROM ZipCodes WHERE Zip = '" & SqlSafe(zip) & "'"
        cmd.CommandText = sSql
        GetCityFromZip = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Reads the Notes text of a document; empty for an unknown document or NULL notes.
    ''' </summary>
    Function GetDocNotes(ByVal con As SqlConnection, ByVal docID As Integer) As String
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT Notes FROM Documents WHERE DocID = " & docID
        cmd.CommandText = sSql
        GetDocNotes = cmd.ExecuteScalar & String.Empty
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Only the first two characters are compared, ignoring case, so JR., Jr and JRX all count, and
    ''' III counts through its II prefix. str needs at least two characters, or Substring throws.
    ''' </summary>
    Function IsSuffix(ByVal str As String) As Boolean
        Dim tst As String = str.Substring(0, 2).ToUpper
        Select Case tst
            Case "JR"
                Return True
            Case "SR"
                Return True
            Case "II"
                Return True
            Case "IV"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Turns typed shortcuts into a month/day/year string: T or TODAY, Y or YESTERDAY, a
    ''' three-letter weekday for that day of the current Sunday-to-Saturday week, text with slashes
    ''' parsed as a date, and four, six or eight digits read as MMDD, MMDDYY or MMDDYYYY. Anything
    ''' that does not end as a valid date returns an empty string.
    ''' </summary>
    Public Function AutoFormatDate(ByVal sIn As String) As String
        Dim sRes As String = ""
        Dim sInUpper As String
        ' Nothing also compares equal to the empty string in VB, so it takes this early exit too.
        If sIn = "" Then
            AutoFormatDate = sRes
            Exit Function
        End If
        sInUpper = sIn.ToUpper
        If sInUpper = "T" Or sInUpper = "TODAY" Then
            sRes = Now.ToShortDateString
        ElseIf sInUpper = "Y" Or sInUpper = "YESTERDAY" Then
            sRes = Now.AddDays(-1).ToShortDateString
        ElseIf sInUpper = "SUN" Then
            ' DayOfWeek counts Sunday as 0 through Saturday as 6, so N minus it lands on weekday N
            ' of this week: MON typed on a Wednesday gives 1 - 3 = -2 days, and SAT always lands
            ' on or after today.
            sRes = Now.AddDays(0 - Now.DayOfWeek).ToShortDateString
        ElseIf sInUpper = "MON" Then
            sRes = Now.AddDays(1 - Now.DayOfWeek).ToShortDateString
        ElseIf sInUpper = "TUE" Then
            sRes = Now.AddDays(2 - Now.DayOfWeek).ToShortDateString
        ElseIf sInUpper = "WED" Then
            sRes = Now.AddDays(3 - Now.DayOfWeek).ToShortDateString
        ElseIf sInUpper = "THU" Then
            sRes = Now.AddDays(4 - Now.DayOfWeek).ToShortDateString
        ElseIf sInUpper = "FRI" Then
            sRes = Now.AddDays(5 - Now.DayOfWeek).ToShortDateString
        ElseIf sInUpper = "SAT" Then
            sRes = Now.AddDays(6 - Now.DayOfWeek).ToShortDateString
        End If
        '' X/X/XXXX
        If InStr(1, sIn, "/") > 0 Then
            Try
                ' CDate yields a Date that is stored back as culture-formatted text and
                ' reformatted below; a slashed string CDate rejects leaves sRes as it was, which
                ' then fails IsDate and gives an empty result.
                sRes = CDate(sIn)
            Catch ex As Exception
            End Try
        ElseIf Len(sIn) = 4 Then
            ' Four digits take the current year; Str puts a leading space before a positive
            ' number, so a space follows the last slash.
            sRes = Mid(sIn, 1, 2) & "/" & Mid(sIn, 3, 2) & "/" & Str(Year(Today))
        ElseIf Len(sIn) = 6 Then
            ' Six digits keep a two-digit year, and DateValue picks the century when the text is
            ' parsed.
            sRes = Mid(sIn, 1, 2) & "/" & Mid(sIn, 3, 2) & "/" & Mid(sIn, 5, 2)
        ElseIf Len(sIn) = 8 Then
            sRes = Mid(sIn, 1, 2) & "/" & Mid(sIn, 3, 2) & "/" & Mid(sIn, 5, 4)
        End If
        ' Digits that are not a real month and day, such as 1345 read as month 13, fail IsDate and
        ' give an empty string.
        If IsDate(sRes) Then
            ' DateValue drops any time part, and the format writes a two-digit month and day and a
            ' four-digit year.
            AutoFormatDate = Format(DateValue(sRes), "MM/dd/yyyy")
        Else
            AutoFormatDate = String.Empty
        End If
    End Function

    ''' <summary>
    ''' Appends a digit to each quarter-section token according to its length: one character gets 2
    ''' and two characters get 4. A spaced pair such as NE SW gives NE4SW4, N alone gives N2, and
    ''' four characters without a space are split into two pairs, so NESW also gives NE4SW4. Lengths
    ''' 3, or 5 and up, with no space return an empty string.
    ''' </summary>
    Function FormatQuarters(ByVal lglPart As String) As String
        Dim ret As String = String.Empty : Dim p1 As String = String.Empty : Dim p2 As String = String.Empty
        ' The space test runs on the trimmed text but the split uses the untrimmed value, and only
        ' the first space splits, so everything after it becomes p2.
        If Trim(lglPart).Contains(" ") Then
            p1 = lglPart.Substring(0, lglPart.IndexOf(" "))
            p2 = lglPart.Substring(lglPart.IndexOf(" ") + 1, lglPart.Length - (lglPart.IndexOf(" ") + 1))
            If p1.Length = 1 Then
                p1 &= "2"
            Else
                p1 &= "4"
            End If
            If p2.Length = 1 Then
                p2 &= "2"
            Else
                p2 &= "4"
            End If
            ret = p1 & p2
        Else
            If lglPart.Length = 1 Then
                lglPart &= "2"
                ret = lglPart
            ElseIf lglPart.Length = 2 Then
                lglPart &= "4"
                ret = lglPart
            ElseIf lglPart.Length = 4 Then
                p1 = lglPart.Substring(0, 2) & "4"
                p2 = lglPart.Substring(2, 2) & "4"
                ret = p1 & p2
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Expects at least eight characters laid out as a four-digit year, two-digit month and
    ''' two-digit day, and reorders them to month/day/year; nothing is validated, and shorter input
    ''' throws from Substring.
    ''' </summary>
    Function FormatDateString(ByVal d As String) As String
        Dim yr As String = d.Substring(0, 4)
        Dim m As String = d.Substring(4, 2)
        Dim dy As String = d.Substring(6, 2)
        Return m & "/" & dy & "/" & yr
    End Function

    ''' <summary>
    ''' Matches the name in information_schema.tables, so a table in any schema, or a view, counts
    ''' as present.
    ''' </summary>
    Function HasConversionTable(ByVal con As SqlConnection, ByVal tbl As String) As Boolean
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql = "SELECT table_name 'TableName' FROM information_schema.tables WHERE table_name = '" & SqlSafe(tbl) & "'"
        cmd.CommandText = sSql
        Dim result As String = cmd.ExecuteScalar & String.Empty
        If Not String.IsNullOrEmpty(result) Then
            HasConversionTable = True
        Else
            HasConversionTable = False
        End If
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Upsert keyed on OptionKey: look up an OptionID first, then update the value when one exists
    ''' or insert a new key and value otherwise.
    ''' </summary>
    Sub SetOption(ByVal OptionKey As String, ByVal sValue As String, Optional ByVal con As SqlConnection = Nothing, Optional ByVal trans As SqlTransaction = Nothing)
        Dim cmd As New SqlCommand
        Dim sSql As String = "SELECT OptionID FROM Options WHERE OptionKey = '" & SqlSafe(OptionKey) & "'"
        cmd.Connection = con
        ' SqlCommand requires a transaction open on its connection to be attached, so when trans
        ' is given both statements here run inside the caller's transaction.
        If trans IsNot Nothing Then cmd.Transaction = trans

        cmd.CommandText = sSql
        ' An OptionID of 0 counts as absent, the same 0-means-missing rule as the lookups.
        If Val(cmd.ExecuteScalar & "") <> 0 Then
            sSql = "UPDATE Options SET OptionValue = '" & SqlSafe(sValue) & "' WHERE OptionKey = '" & SqlSafe(OptionKey) & "'"
        Else
            sSql = "INSERT INTO Options (OptionKey, OptionValue) VALUES ('" & SqlSafe(OptionKey) & "', '" & SqlSafe(sValue) & "')"
        End If
        ' The same command object is reused, so the write keeps the connection and transaction set
        ' above.
        cmd.CommandText = sSql
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the name of the remote client when the process runs in a remote session, otherwise
    ''' this computer's own name.
    ''' </summary>
    Public Function GetMachineName() As String
        Try
            ' CLIENTNAME holds the connecting client's name in a remote session; the value Console
            ' marks a local console session.
            Dim sMac = Environment.GetEnvironmentVariable("CLIENTNAME")
            If sMac = "Console" Then
                sMac = ""
            End If
            GetMachineName = sMac
        Catch ex As Exception
            GetMachineName = ""
        End Try
        ' Nothing from a missing variable compares equal to an empty string in VB, so both that
        ' and Console fall back to this computer's name.
        If GetMachineName = "" Then GetMachineName = Environment.MachineName
    End Function

    ''' <summary>
    ''' Log file handles kept at module level so any part of the program can reach them.
    ''' </summary>
    Friend mLogWriter As StreamWriter
    Friend mLogFile As FileStream

    ''' <summary>
    ''' Report file and writer shared by every report routine below; each routine replaces them, so
    ''' only one report can be written at a time.
    ''' </summary>
    Friend mReportFile As FileStream
    Friend mReportWriter As StreamWriter

    Friend mWarning As Boolean

    ''' <summary>
    ''' Writes one line to the current report. After a report's Finally closes the writer, CanWrite
    ''' on the closed stream is False, so later calls only print a debug line; mReportFile must
    ''' first be created by one of the report routines, or the property read throws.
    ''' </summary>
    Public Sub WriteReportEntry(ByVal msg As String)
        If mReportFile.CanWrite Then
            mReportWriter.WriteLine(msg)
        Else
            Debug.WriteLine("Can't write to report")
        End If
    End Sub

    ''' <summary>
    ''' Separate timestamps let each UpdateStatus overload throttle on its own, so a call to one
    ''' never delays the others.
    ''' </summary>
    Dim uLastUpdate As Date
    Dim uStatusLastUpdate As Date
    Dim uStatusWithTotalLastUpdate As Date
    ''' <summary>
    ''' Shared by both counting overloads: the number in parentheses is Count minus the count last
    ''' shown, so 500 followed by 740 shows (240).
    ''' </summary>
    Dim previousCount As Integer = 0

    ''' <summary>
    ''' Refreshes the status label at most once a second unless Force is set; a skipped call changes
    ''' nothing, not even previousCount.
    ''' </summary>
    Public Sub UpdateStatus(ByVal Message As String, ByVal Count As Integer, Optional ByVal Force As Boolean = False)
        If uLastUpdate.AddSeconds(1) <= Now Or Force Then
            'MUST SEE IF DATE/TIME NOW > 1 SEC SINCE LAST UPDATE
            frmMain.lblStatus.Text = Message & " Count: " & Count & " (" & Count - previousCount & ")"
            previousCount = Count
            ' DoEvents lets the form repaint and handle input while a long loop runs on the UI
            ' thread.
            Application.DoEvents()
            uLastUpdate = Now
        End If
    End Sub

    Public Sub UpdateStatus(ByVal Message As String, ByVal Count As Integer, ByVal Total As Integer, Optional ByVal Force As Boolean = False)
        If uStatusWithTotalLastUpdate.AddSeconds(1) <= Now Or Force Then
            ' Count over Total as a percentage rounded by CInt, for example 37 of 120 is 30.83 and
            ' shows 31; Total must be non-zero for CInt to accept the result.
            Dim percent As Integer = CInt(100.0 * Count / Total)
            'MUST SEE IF DATE/TIME NOW > 1 SEC SINCE LAST UPDATE
            frmMain.lblStatus.Text = Message & " Percent: " & percent & "% Count: " & Count & " (" & Count - previousCount & ")"
            previousCount = Count
            Application.DoEvents()
            uStatusWithTotalLastUpdate = Now
        End If
    End Sub

    ''' <summary>
    ''' Message-only form with its own timestamp; Force bypasses the one-second gate, so a final
    ''' message always appears.
    ''' </summary>
    Public Sub UpdateStatus(ByVal Message As String, Optional ByVal Force As Boolean = False)
        If uStatusLastUpdate.AddSeconds(1) <= Now Or Force Then
            'MUST SEE IF DATE/TIME NOW > 1 SEC SINCE LAST UPDATE
            frmMain.lblStatus.Text = Message
            Application.DoEvents()
            uStatusLastUpdate = Now
        End If
    End Sub

    ''' <summary>
    ''' Writes MarriageLicenseBalancingReport.txt in sPath, replacing any file already there, with
    ''' license and party counts, then closes the writer and tells the user.
    ''' </summary>
    Public Sub DoMarriageLicenseBalanceReport(ByVal con As SqlConnection, ByVal sPath As String)
        Dim MLcmd As New SqlCommand
        Dim MLdr As Object
        MLcmd.Connection = con

        mReportFile = New FileStream(sPath & "\MarriageLicenseBalancingReport.txt", FileMode.Create)
        mReportWriter = New StreamWriter(mReportFile)

        Try
            WriteReportEntry("------------------- MARRIAGE LICENSE COUNTS FOR EXAMPLE REGION ------------------")

            ' MarriageParties is joined twice, once per party slot; the HAVING clause keeps only
            ' the group where the first join is type 1 and the second type 2. Each COUNT counts
            ' joined rows, so a license with two type-1 parties and one type-2 party adds 2 to
            ' every column of that group.
            Dim sMarriageLicBalanceSQL As String = "SELECT COUNT(MarriageLicenses.LicenseID) AS Licenses, COUNT(MarriageParties.PartyID) AS Party1, COUNT(MarriageParties_1.PartyID) AS Party2 " & _
                                                 "FROM MarriageLicenses LEFT JOIN MarriageParties AS MarriageParties_1 ON MarriageLicenses.LicenseID = MarriageParties_1.LicenseID " & _
                                                 "LEFT JOIN MarriageParties ON MarriageLicenses.LicenseID = MarriageParties.LicenseID " & _
                                                 "GROUP BY MarriageParties.Type, MarriageParties_1.Type " & _
                                                 "HAVING MarriageParties.Type = 1 AND MarriageParties_1.Type = 2"

            Dim sParty1Count As String
            Dim sParty2Count As String
            Dim sLicCount As String
            Dim MLdt As DataTable
            Dim MLda As SqlDataAdapter

            MLdt = New DataTable
            MLda = New SqlDataAdapter

            MLcmd.CommandText = sMarriageLicBalanceSQL
            MLda.SelectCommand = MLcmd
            MLda.Fill(MLdt)

            If MLdt.Rows.Count > 0 Then

                WriteReportEntry("Marriage License totals")
                WriteReportEntry("Licenses         Party 1 Count   Party 2 Count")
                WriteReportEntry("--------------   --------------- -------------")

                ' An Object loop variable over Rows makes the column reads below late-bound.
                For Each MLdr In MLdt.Rows

                    ' Each count is right-aligned, to widths 14, 18 and 14, so the numbers sit
                    ' under the header columns.
                    sLicCount = Val(MLdr("Licenses") & "").ToString.PadLeft(14, " ")

                    sParty1Count = Val(MLdr("Party1") & "").ToString.PadLeft(18, " ")

                    sParty2Count = Val(MLdr("Party2") & "").ToString.PadLeft(14, " ")

                    WriteReportEntry(sLicCount & sParty1Count & sParty2Count)

                Next

                WriteReportEntry("")
                mReportWriter.Flush()

                MLdt.Clear()

            End If
        Finally
            ' Closing the writer also closes mReportFile, and it runs even when a query throws, so
            ' the file is released; the exception still reaches the caller and the message box is
            ' skipped.
            mReportWriter.Close()
        End Try

        MLcmd.Dispose()
        MessageBox.Show("Marriage License Report Written")
    End Sub

    ''' <summary>
    ''' Writes TitlesBalancingReport.txt with the title count, the earliest and latest IssueDate,
    ''' the cancelled count and the lien count.
    ''' </summary>
    Public Sub DoTitlesBalancingReport(ByVal con As SqlConnection, ByVal sPath As String)
        Dim cmd As New SqlCommand
        Dim sSql As String
        Dim iCount As Integer
        Dim sIssueDate As String
        Dim sIssueLateDate As String
        cmd.Connection = con

        mReportFile = New FileStream(sPath & "\TitlesBalancingReport.txt", FileMode.Create)
        mReportWriter = New StreamWriter(mReportFile)

        Try
            WriteReportEntry("------------------- TITLES AND LIENS COUNTS FOR SAMPLE REGION ------------------")

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Titles"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of Titles: " & iCount & vbCrLf)

            sIssueDate = String.Empty
            sSql = "SELECT TOP 1 IssueDate FROM Titles WHERE IssueDate IS NOT NULL ORDER BY IssueDate"
            cmd.CommandText = sSql
            ' ExecuteScalar returns a boxed date that is converted to String on assignment; with
            ' no non-null IssueDate it returns Nothing, the string is Nothing, and the line is
            ' left out.
            sIssueDate = cmd.ExecuteScalar()
            If Not String.IsNullOrEmpty(sIssueDate) Then
                ' DateValue and TimeValue parse that text back and reprint it as a short date
                ' followed by a long time.
                sIssueDate = DateValue(sIssueDate).ToShortDateString & " " & TimeValue(sIssueDate).ToLongTimeString
                WriteReportEntry("Earliest issued title date and time: " & sIssueDate & vbCrLf)
            End If

            sIssueLateDate = String.Empty
            sSql = "SELECT TOP 1 IssueDate FROM Titles WHERE IssueDate IS NOT NULL ORDER BY IssueDate DESC"
            cmd.CommandText = sSql
            sIssueLateDate = cmd.ExecuteScalar()
            If Not String.IsNullOrEmpty(sIssueLateDate) Then
                sIssueLateDate = DateValue(sIssueLateDate).ToShortDateString & " " & TimeValue(sIssueLateDate).ToLongTimeString
                WriteReportEntry("Latest issued title date and time: " & sIssueLateDate & vbCrLf)
            End If

            mReportWriter.Flush()

            iCount = 0
            ' Only titles with Cancelled = 1 are counted; a NULL flag does not match.
            sSql = "SELECT COUNT(*) FROM Titles WHERE Cancelled = 1"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of cancelled titles: " & iCount & vbCrLf)
            mReportWriter.Flush()

            iCount = 0
            sSql = "SELECT COUNT(*) FROM TitleLiens"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of liens for titles: " & iCount & vbCrLf)
            mReportWriter.Flush()
        Finally
            mReportWriter.Close()
        End Try
        cmd.Dispose()
        MessageBox.Show("Titles Balancing Report Written")
    End Sub

    ''' <summary>
    ''' Writes DocCountsReport.txt with, for each instrument code, the earliest and latest record
    ''' time of its documents and how many document links use it.
    ''' </summary>
    Public Sub DoDocCountsReport(ByVal con As SqlConnection, ByVal sPath As String)
        Dim cmd As New SqlCommand
        Dim sSql As String
        Dim odr As Object
        cmd.Connection = con

        mReportFile = New FileStream(sPath & "\DocCountsReport.txt", FileMode.Create)
        mReportWriter = New StreamWriter(mReportFile)

        Try
            WriteReportEntry("------------------- DOC COUNTS FOR EXAMPLE REGION ------------------")

            Dim odt As DataTable
            Dim oda As SqlDataAdapter
            Dim sType As String
            Dim sInstr As String
            Dim sRecMin As String
            Dim sRecMax As String

            odt = New DataTable
            oda = New SqlDataAdapter

            ' Inner joins drop instruments with no documents, and COUNT(Code) counts joined rows,
            ' so a document linked twice to one instrument is counted twice.
            sSql = "SELECT Code AS Type, [Name] AS Instrument, MIN(RecordDateTime) AS MINRECDATE, MAX(RecordDateTime) AS MAXRECDATE, COUNT(Code) AS [Count] FROM Instruments INNER JOIN DocInstruments ON Instruments.InstrumentID = DocInstruments.InstrumentID INNER JOIN Documents ON Documents.DocID = DocInstruments.DocID GROUP BY Code, [Name] ORDER BY Code"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Doc counts by instrument code:")
                WriteReportEntry("TYPE                      MINRECDATE               MAXRECDATE                     COUNT")
                WriteReportEntry("------------------------- ------------------------ ------------------------ -----------")
                For Each odr In odt.Rows
                    sInstr = String.Empty
                    sRecMin = String.Empty
                    sRecMax = String.Empty
                    sType = String.Empty
                    ' Each column is padded only when not NULL, so a NULL date collapses its
                    ' column and shifts the rest of that line left. sInstr holds the code and
                    ' sType holds the count.
                    If Not IsDBNull(odr("Type")) Then
                        sInstr = odr("Type").ToString.PadRight(26, " ")
                    End If
                    If Not IsDBNull(odr("MINRECDATE")) Then
                        sRecMin = odr("MINRECDATE").ToString.PadRight(26, " ")
                    End If
                    If Not IsDBNull(odr("MAXRECDATE")) Then
                        sRecMax = odr("MAXRECDATE").ToString.PadRight(26, " ")
                    End If
                    ' The query's alias is Count; DataRow lookup by name falls back to ignoring
                    ' case, so COUNT finds it.
                    If Not IsDBNull(odr("COUNT")) Then
                        sType = odr("COUNT").ToString.PadLeft(10, " ")
                    End If
                    ' Rows with a NULL code are left out of the report.
                    If Not String.IsNullOrEmpty(sInstr) Then
                        WriteReportEntry(sInstr & sRecMin & sRecMax & sType)
                    End If
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
                odt.Clear()
            End If
        Finally
            mReportWriter.Close()
        End Try
        cmd.Dispose()
        MessageBox.Show("Report Written")
    End Sub

    ''' <summary>
    ''' Writes BalancingReport.txt: totals for documents, instruments, receipts, legals,
    ''' subdivisions, cities, related documents and parties; counts of documents lacking each kind
    ''' of child row; unused instruments; per-year and per-department document and image counts;
    ''' duplicate document numbers; and image totals.
    ''' </summary>
    Public Sub DoConversionReport(ByVal con As SqlConnection, ByVal sPath As String)
        Dim cmd As New SqlCommand
        Dim sSql As String
        Dim iCount As Integer
        Dim odr As Object
        cmd.Connection = con

        mReportFile = New FileStream(sPath & "\BalancingReport.txt", FileMode.Create)
        mReportWriter = New StreamWriter(mReportFile)

        Try
            WriteReportEntry("-------------- CONVERSION STATS FOR EXAMPLE REGION ------------------")

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Documents"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of Index Records Converted: " & iCount & vbCrLf)

            Dim sDocRecord As String = String.Empty
            ' TOP 1 in ascending order gives the earliest RecordDateTime; SQL Server sorts NULL
            ' first, so a NULL there gives an empty string and the line is skipped. The DESC query
            ' below gives the latest.
            sSql = "SELECT TOP 1 RecordDateTime FROM Documents ORDER BY RecordDateTime"
            cmd.CommandText = sSql
            sDocRecord = cmd.ExecuteScalar() & String.Empty

            If Not String.IsNullOrEmpty(sDocRecord) Then
                sDocRecord = DateValue(sDocRecord).ToShortDateString & " " & TimeValue(sDocRecord).ToLongTimeString
                WriteReportEntry("First Recorded document date and time: " & sDocRecord)
            End If

            mReportWriter.Flush()

            Dim sDocRecordLast As String = String.Empty
            sSql = "SELECT TOP 1 RecordDateTime FROM Documents ORDER BY RecordDateTime DESC"
            cmd.CommandText = sSql
            sDocRecordLast = cmd.ExecuteScalar() & String.Empty
            If Not String.IsNullOrEmpty(sDocRecordLast) Then
                sDocRecordLast = DateValue(sDocRecordLast).ToShortDateString & " " & TimeValue(sDocRecordLast).ToLongTimeString
                WriteReportEntry("Last Recorded document date and time:  " & sDocRecordLast & vbCrLf)
            End If

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Instruments"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Instrument types converted: " & iCount)
            WriteReportEntry("")
            mReportWriter.Flush()

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Receipts"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Total Receipts: " & iCount)

            Dim iRecord As Integer = 0
            ' Only ReceiptID = 0 counts as no receipt here; a NULL ReceiptID does not equal 0 and
            ' is not counted.
            sSql = "SELECT COUNT(*) FROM Documents WHERE ReceiptID = 0"
            cmd.CommandText = sSql
            iRecord = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Records with no receipts: " & iRecord & vbCrLf)
            mReportWriter.Flush()

            Dim iLegal As Integer = 0
            sSql = "SELECT COUNT(*) FROM Legals"
            cmd.CommandText = sSql
            iLegal = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Total Legals: " & iLegal)

            iRecord = 0
            ' NOT IN against the child table counts documents that have no Legals row at all.
            sSql = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN(SELECT DocID FROM Legals)"
            cmd.CommandText = sSql
            iRecord = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Records with no Legals: " & iRecord)

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Subdivisions"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of Subdivisions converted: " & iCount)

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Cities"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of Cities converted: " & iCount & vbCrLf)
            mReportWriter.Flush()

            WriteReportEntry("")
            mReportWriter.Flush()

            iCount = 0
            sSql = "SELECT COUNT(*) FROM RelatedDocs"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Total Related Docs: " & iCount)

            WriteReportEntry("")
            mReportWriter.Flush()

            Dim iGrantor As Integer = 0
            Dim iGrantee As Integer = 0
            ' PartyType 1 is reported as grantor and 2 as grantee.
            sSql = "SELECT COUNT(*) FROM Parties WHERE PartyType = 1"
            cmd.CommandText = sSql
            iGrantor = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Total Grantors: " & iGrantor)

            sSql = "SELECT COUNT(*) FROM Parties WHERE PartyType = 2"
            cmd.CommandText = sSql
            iGrantee = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Total Grantees: " & iGrantee & vbCrLf)
            mReportWriter.Flush()

            Dim iParty As Integer = 0
            Dim iNoGrantor As Integer = 0
            Dim iNoGrantee As Integer = 0
            sSql = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Parties)"
            cmd.CommandText = sSql
            iParty = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Records with no parties: " & iParty)

            ' The two missing-type counts are separate queries, so a document with parties of only
            ' one type appears in exactly one of them.
            sSql = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Parties WHERE PartyType = 1)"
            cmd.CommandText = sSql
            iNoGrantor = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Records with no grantors: " & iNoGrantor)

            sSql = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Parties WHERE PartyType = 2)"
            cmd.CommandText = sSql
            iNoGrantee = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Records with no grantees: " & iNoGrantee & vbCrLf)
            mReportWriter.Flush()

            Dim sType As String
            Dim sInstr As String
            Dim odt As DataTable
            Dim oda As SqlDataAdapter
            Dim sTemp As String

            oda = New SqlDataAdapter
            odt = New DataTable

            ' Instruments that no DocInstruments row references, listed with the code padded to
            ' ten characters before the name.
            sSql = "SELECT InstrumentID, Name, Code From Instruments WHERE InstrumentID NOT IN (SELECT InstrumentID FROM DocInstruments) ORDER BY Name"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Instruments not used on Documents:")
                WriteReportEntry("Code      Name")
                For Each odr In odt.Rows
                    sInstr = odr("Name")
                    sType = odr("Code")
                    sType = sType.PadRight(10, " ")
                    WriteReportEntry(sType & sInstr)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
                odt.Clear()
            End If

            ' A fresh DataTable for each section keeps one query's columns from mixing with the
            ' next; the adapter and command are reused.
            odt = New DataTable
            ' Groups documents by the year of RecordDateTime; documents with a NULL time fall into
            ' one group whose Year is NULL, which prints as an empty year.
            sSql = "SELECT DATEPART([YEAR] , RecordDateTime) AS Year, COUNT(Documents.DocID) AS DocCount FROM Documents GROUP BY DATEPART([YEAR], RecordDateTime) ORDER BY DATEPART([YEAR], RecordDateTime)"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Record counts by year:")
                WriteReportEntry("Year     Total Records")
                For Each odr In odt.Rows
                    Dim sYear As String = odr("Year") & String.Empty
                    ' Val gives a Double, which prints as plain digits without grouping separators
                    ' before padding.
                    sTemp = Val(odr("DocCount") & "").ToString
                    ' The year is printed as it is, followed by the count right-aligned in 12
                    ' characters.
                    sTemp = sTemp.PadLeft(12, " ")
                    WriteReportEntry(sYear & sTemp)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            odt = New DataTable

            ' The inner join with Images makes this count images, not documents: a document with
            ' three images adds 3 to its year.
            sSql = "SELECT DATEPART([YEAR], RecordDateTime) AS Year, COUNT(ImageID) AS ImageCount FROM Documents INNER JOIN Images ON Documents.DocID = Images.DocID GROUP BY DATEPART([YEAR], RecordDateTime) ORDER BY DATEPART([YEAR], RecordDateTime)"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Image counts by year:")
                WriteReportEntry("Year     Total Images")
                For Each odr In odt.Rows
                    Dim sYear As String = odr("Year") & String.Empty
                    sTemp = Val(odr("ImageCount") & "").ToString
                    sTemp = sTemp.PadLeft(12, " ")
                    WriteReportEntry(sYear & sTemp)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            odt = New DataTable

            ' Counts documents rather than images: a document with three images adds 1 to its year
            ' here.
            sSql = "SELECT DATEPART([YEAR], RecordDateTime) AS Year, COUNT(Documents.DocID) AS DocsWithImages FROM Documents WHERE Documents.DocID in (SELECT Images.DocID  FROM Images) GROUP BY DATEPART([YEAR], RecordDateTime) ORDER BY DATEPART([YEAR], RecordDateTime)"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Document counts with images by year:")
                WriteReportEntry("Year     Docs with images")
                For Each odr In odt.Rows
                    Dim sYear As String = odr("Year") & String.Empty
                    sTemp = Val(odr("DocsWithImages") & "").ToString
                    sTemp = sTemp.PadLeft(12, " ")
                    WriteReportEntry(sYear & sTemp)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            odt = New DataTable

            ' Complement of the previous section: documents per year that have no Images row.
            sSql = "SELECT DATEPART([YEAR], RecordDateTime) AS Year, COUNT(Documents.DocID) AS DocsWithoutImages FROM Documents WHERE Documents.DocID not in (SELECT Images.DocID  FROM Images) GROUP BY DATEPART([YEAR], RecordDateTime) ORDER BY DATEPART([YEAR], RecordDateTime)"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Document counts without images by year:")
                WriteReportEntry("Year     Docs without images")
                For Each odr In odt.Rows
                    Dim sYear As String = odr("Year") & String.Empty
                    sTemp = Val(odr("DocsWithoutImages") & "").ToString
                    sTemp = sTemp.PadLeft(12, " ")
                    WriteReportEntry(sYear & sTemp)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            odt = New DataTable
            ' Grouped by department; the inner join leaves out documents whose DepartmentID has no
            ' Departments row.
            sSql = "SELECT COUNT(*) AS DocCount, DeptName, DepartmentID FROM Documents INNER JOIN Departments ON Documents.DepartmentID = Departments.DeptID GROUP BY DeptName, DepartmentID ORDER BY DeptName"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Record counts by department:")
                WriteReportEntry("Records       Department")
                For Each odr In odt.Rows
                    sTemp = Val(odr("DocCount") & "").ToString
                    Dim sDept As String = odr("DeptName")
                    ' The count is right-aligned in 8 characters and followed by seven spaces
                    ' before the department name.
                    sTemp = sTemp.PadLeft(8, " ")
                    WriteReportEntry(sTemp & "       " & sDept)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            odt = New DataTable
            ' Images per department, reached through each image's document; departments with no
            ' images do not appear.
            sSql = "SELECT DeptName, COUNT(ImageID) AS ImageCount FROM Departments INNER JOIN Documents ON Departments.DeptID = Documents.DepartmentID INNER JOIN Images ON Documents.DocID = Images.DocID GROUP BY DeptName ORDER BY DeptName"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then
                WriteReportEntry("Image counts by department:")
                WriteReportEntry("Images        Department")
                For Each odr In odt.Rows
                    sTemp = Val(odr("ImageCount") & "").ToString
                    Dim sDept As String = odr("DeptName")
                    sTemp = sTemp.PadLeft(8, " ")
                    WriteReportEntry(sTemp & "       " & sDept)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            odt = New DataTable
            ' The subquery finds document numbers used by more than one document in any
            ' department, and the outer query counts them per department. A number used once in
            ' each of two departments therefore shows as two lines with a count of 1 each.
            sSql = "SELECT DocNumber, DeptName, COUNT(DocNumber) AS dupes FROM DOCUMENTS INNER JOIN " & _
                   "Departments ON Documents.DepartmentID = Departments.DeptID WHERE " & _
                   "(DocNumber IN (SELECT DocNumber FROM Documents AS temp GROUP BY DocNumber " & _
                   "HAVING (COUNT(DocID) > 1))) GROUP BY DocNumber, DeptName ORDER BY DocNumber"
            cmd.CommandText = sSql
            oda.SelectCommand = cmd
            oda.Fill(odt)
            If odt.Rows.Count > 0 Then

                WriteReportEntry("Duplicate doc numbers:")
                WriteReportEntry("DocNumber           Department          Duplicates")
                For Each odr In odt.Rows
                    Dim sDocNumber = CStr(odr("DocNumber"))
                    Dim sDeptName = CStr(odr("DeptName"))
                    Dim sDupes = Val(odr("dupes") & "").ToString

                    ' PadRight and PadLeft never truncate, so a value longer than its width pushes
                    ' the following columns right.
                    sDocNumber = sDocNumber.PadRight(20, " ")
                    sDeptName = sDeptName.PadRight(20, " ")
                    sDupes = sDupes.PadLeft(3, " ")

                    WriteReportEntry(sDocNumber & sDeptName & sDupes)
                Next
                WriteReportEntry("")
                mReportWriter.Flush()
            End If

            iCount = 0
            sSql = "SELECT COUNT(*) FROM Images"
            cmd.CommandText = sSql
            iCount = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Total Images: " & iCount)

            iRecord = 0
            ' Documents with no Images row, the per-document total behind the yearly sections
            ' above.
            sSql = "SELECT COUNT(*) FROM Documents WHERE DocID NOT IN (SELECT DocID FROM Images)"
            cmd.CommandText = sSql
            iRecord = Val(cmd.ExecuteScalar & "")
            WriteReportEntry("Number of Records without Images: " & iRecord & vbCrLf)
            mReportWriter.Flush()

        Finally
            mReportWriter.Close()
        End Try
        cmd.Dispose()
        MessageBox.Show("Report Written")
    End Sub

    ''' <summary>
    ''' Prepares a value for placing between single quotes in a SQL literal by doubling each quote:
    ''' it's becomes it''s. Appending an empty string first turns Nothing and DBNull into empty text
    ''' and any other object into its string form.
    ''' </summary>
    Function SqlSafe(ByVal o As Object) As String
        Dim oValue As String = o & ""
        Return oValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Packs the arguments into a ConversionLog and stores it at once; exceptions from storing are
    ''' not caught here and reach the caller. sec is the section name as text, as InsertDocument
    ''' passes ConversionSections.Documents.ToString().
    ''' </summary>
    Public Sub WriteConversionLog(ByVal docId As Integer, ByVal docNum As String, origVal As String, newVal As String, exc As String, detail As String, cmt As String, sec As String, typ As String)
        Dim log As New ConversionLog With {
               .DocID = docId,
               .ConversionSection = sec,
               .DocNumber = docNum,
               .Exception = exc,
               .Comment = cmt,
               .InnerException = detail,
               .Type = typ,
               .NewValue = newVal,
               .OriginalValue = origVal
           }
        ConversionStorage.DataController.ConversionLogProvider.StoreConversionLog(log)

    End Sub

    ''' <summary>
    ''' Reads a column by name and returns it trimmed; an empty field name or a NULL value gives an
    ''' empty string. A name missing from the reader's result set throws from the indexer.
    ''' </summary>
    Public Function getDataField(dataReader As System.Data.Odbc.OdbcDataReader, fieldName As String) As String
        Dim value As String = String.Empty
        If Not String.IsNullOrEmpty(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                value = Trim(CStr(dataReader(fieldName)))
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' OLE DB counterpart of the ODBC version above, with the same rules.
    ''' </summary>
    Public Function getDataField(dataReader As System.Data.OleDb.OleDbDataReader, fieldName As String) As String
        Dim value As String = String.Empty
        If Not String.IsNullOrEmpty(fieldName) Then
            If Not IsDBNull(dataReader(fieldName)) Then
                value = Trim(CStr(dataReader(fieldName)))
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' IT it's in a Document that needs to be cleaned up determine
    ''' what kind of data is in thet field and set the destination name
    ''' (enumeration) to help figure out the field and table where it will go
    ''' </summary>
    ''' <param name="dataType"></param>
    ''' <param name="destFieldName"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks>This used to be needed for more fields since Notes was the only other field in the
    ''' Document table that needed to be cleaned up. However, with as little data that made it's way
    ''' into Notes this may no longer be needed.</remarks>
    Public Function getDirtyField(ByVal dataType As ConvertedDataType, ByVal destFieldName As DocumentTextCleaner.Field, ByVal value As String) As DirtyFieldData
        ' Only DataType, FieldName and SingleValue are set on the new DirtyFieldData.
        Return New DirtyFieldData With {.DataType = dataType, .FieldName = destFieldName, .SingleValue = value}
    End Function

    ''' <summary>
    ''' Fill opens the command's connection when it is closed and closes it again afterwards, while
    ''' an already open connection stays open. The table comes back even when the query returns no
    ''' rows.
    ''' </summary>
    Public Function getDataTable(command As System.Data.OleDb.OleDbCommand) As DataTable
        Dim dt As New DataTable
        Dim da As New System.Data.OleDb.OleDbDataAdapter
        da.SelectCommand = command
        da.Fill(dt)
        da.Dispose()
        Return dt
    End Function

    ''' <summary>
    ''' ODBC counterpart of the OLE DB version above, with the same behaviour.
    ''' </summary>
    Public Function getDataTable(command As System.Data.Odbc.OdbcCommand) As DataTable
        Dim dt As New DataTable
        Dim da As New System.Data.Odbc.OdbcDataAdapter
        da.SelectCommand = command
        da.Fill(dt)
        da.Dispose()
        Return dt
    End Function

    ''' <summary>
    ''' A storage failure is logged with document id 0 and an empty document number, since an
    ''' instrument belongs to no single document, and is not rethrown.
    ''' </summary>
    Public Sub InsertInstrument(instrument As Instrument)
        Try
            ConversionStorage.DataController.Instruments.StoreInstrument(instrument)
        Catch ex As Exception
            ConversionLogWriter.LogError(0, String.Empty, ConversionSections.Documents, "Exception occurred writing an Instrument", ex, "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the link between a document and an instrument with its book and page; a storage
    ''' failure is logged against that document and not rethrown.
    ''' </summary>
    Public Sub InsertDocumentInstrument(iDocID As Integer, iInstID As Integer, sBook As String, sPage As String, docNum As String)
        Try
            Dim docInstrument As New DocumentInstrument With {
                    .DocumentId = iDocID,
                    .InstrumentId = iInstID,
                    .Book = sBook,
                    .Page = sPage
                }
            ConversionStorage.DataController.DocumentInstruments.StoreDocumentInstrument(docInstrument)
        Catch ex As Exception
            ConversionLogWriter.LogError(iDocID, docNum, ConversionSections.Documents, "Exception occurred writing the DocumentInstrument for document: " & docNum, ex, "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one receipt line charging totalFees for the document's instrument; a storage failure
    ''' is logged against the document and not rethrown.
    ''' </summary>
    Public Sub InsertReceiptItem(receiptID As Integer, iDocID As Integer, iInstID As Integer, totalFees As Decimal, docNum As String)
        Try
            Dim newReceiptItem As New ReceiptItem With {
                    .ReceiptID = receiptID,
                    .DocID = iDocID,
                    .InstrumentID = iInstID,
                    .ChargeTotal = totalFees
            }
            ConversionStorage.DataController.receiptitem.StoreReceiptItem(newReceiptItem)
        Catch ex As Exception
            ConversionLogWriter.LogError(iDocID, docNum, ConversionSections.Documents, "Exception occurred writing the ReceiptItem for document: " & docNum, ex, "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' The whole list goes to storage in one call, so a failure is logged once for the document
    ''' rather than per item.
    ''' </summary>
    Public Sub InsertTransactionsItems(transactionsItems As List(Of Transaction), docID As Integer, docNum As String)
        Try
            ConversionStorage.DataController.transaction.StoreTransactions(transactionsItems)
        Catch ex As Exception
            ConversionLogWriter.LogError(docID, docNum, ConversionSections.Documents, "Exception occurred writing the TransactionsItems for document: " & docNum, ex, "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' IDENT_CURRENT returns the last identity value generated for the named table by any session,
    ''' so an insert from another connection can change the result. A table without an identity
    ''' column, or an unknown name, gives NULL and so 0.
    ''' </summary>
    Public Function GetNewRecordID(ByVal con As SqlConnection, ByVal table As String) As Integer
        Dim cmd As New SqlCommand
        cmd.Connection = con
        Dim sSql As String = "SELECT IDENT_CURRENT('" & SqlSafe(table) & "')"
        cmd.CommandText = sSql
        GetNewRecordID = Val(cmd.ExecuteScalar() & String.Empty)
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Copies each listed property of d into a new Document and stores that copy, so d itself is
    ''' never handed to storage. A failure is logged through WriteConversionLog with the exception
    ''' message and, when present, the inner exception's full text.
    ''' </summary>
    Public Sub InsertDocument(ByVal con As SqlConnection, ByVal d As Document)

        Dim doc As New Document With {
            .DocNum = d.DocNum,
            .RecDateTime = d.RecDateTime,
            .DocDate = d.DocDate,
            .DeptID = d.DeptID,
            .Consideration = d.Consideration,
            .Notes = d.Notes,
            .CreatorID = d.CreatorID,
            .DateCreated = d.DateCreated,
            .DateModified = d.DateModified,
            .DateReturned = d.DateReturned,
            .DateValidated = d.DateValidated,
            .Pages = d.Pages,
            .CustID = d.CustID,
            .UCCDesc = d.UCCDesc,
            .ReturnTo = d.ReturnTo,
            .ReturnAddress1 = d.ReturnAddress1,
            .ReturnAddress2 = d.ReturnAddress2,
            .ReturnCity = d.ReturnCity,
            .ReturnState = d.ReturnState,
            .ReturnZip = d.ReturnZip,
            .FileNumber = d.FileNumber,
            .OldDocNumber = d.OldDocNumber,
            .Paid = d.Paid,
            .eVendorID = d.eVendorID,
            .ReceivedFrom = d.ReceivedFrom,
            .TitleNumber = d.TitleNumber,
            .ReleasedBy = d.ReleasedBy,
            .ReceiptID = d.ReceiptID
           }
        Try
            ConversionStorage.DataController.Documents.StoreDocument(doc)
        Catch ex As Exception
            WriteConversionLog(d.Id, d.DocNum, String.Empty, String.Empty, ex.Message, If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString), "Exception occurred writing document " & d.DocNum, ConversionSections.Documents.ToString(), "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a CleanedUpDocument onto a Document, with OldDocNumber set to empty, and stores it. The
    ''' Document is returned whether or not storing threw; on failure the error is logged with
    ''' document id 0 and the document number.
    ''' </summary>
    Public Function InsertDocument(cleanDocument As CleanedUpDocument) As Document

        Dim doc As New Document With {
            .Consideration = cleanDocument.Consideration,
            .CreatorID = cleanDocument.UserID,
            .CustID = cleanDocument.CustID,
            .DateCreated = cleanDocument.CreateDateTime,
            .DateModified = cleanDocument.LastModDateTime,
            .DateReturned = cleanDocument.ReturnDate,
            .DateValidated = cleanDocument.ValidatedDate,
            .DeptID = cleanDocument.DeptID,
            .DocDate = cleanDocument.DocDate,
            .DocNum = cleanDocument.DocNumber,
            .eVendorID = cleanDocument.EVendorID,
            .FileNumber = cleanDocument.FileNumber,
            .LastModID = cleanDocument.LastModID,
            .Notes = cleanDocument.Notes,
            .OldDocNumber = String.Empty,
            .Pages = cleanDocument.Pages,
            .Paid = cleanDocument.Paid,
            .RecDateTime = cleanDocument.RecordDateTime,
            .ReceiptID = cleanDocument.ReceiptID,
            .ReceivedFrom = cleanDocument.ReceivedFrom,
            .ReleasedBy = cleanDocument.ReleasedBy,
            .ReturnTo = cleanDocument.ReturnTo,
            .ReturnAddress1 = cleanDocument.ReturnAdd1,
            .ReturnAddress2 = cleanDocument.ReturnAdd2,
            .ReturnCity = cleanDocument.ReturnCity,
            .ReturnState = cleanDocument.ReturnState,
            .ReturnZip = cleanDocument.ReturnZip,
            .TitleNumber = cleanDocument.TitleNumber,
            .UCCDesc = cleanDocument.UCCDesc
           }
        Try
            ConversionStorage.DataController.Documents.StoreDocument(doc)
        Catch ex As Exception
            ConversionLogWriter.LogError(0, doc.DocNum, ConversionSections.Documents, "Exception occurred writing the document: " & doc.DocNum, ex, "Exception")
        End Try
        Return doc
    End Function

    ''' <summary>
    ''' Stores the party through the data controller; a failure is logged under the Parties section
    ''' against p.DocumentID and not rethrown.
    ''' </summary>
    Public Sub InsertParty(ByVal DocNum As String, ByVal con As SqlConnection, ByVal p As Party)
        Try
            ConversionStorage.DataController.Parties.StoreParty(p)
        Catch ex As Exception
            ConversionLogWriter.LogError(p.DocumentID, DocNum, ConversionSections.Parties, "Exception occurred writing the party for document: " & DocNum, ex, "Exception")
        End Try

    End Sub

    ''' <summary>
    ''' Stores the legal description; a failure is logged under Legals against legal.DocID and not
    ''' rethrown.
    ''' </summary>
    Public Sub InsertLegal(ByVal DocNum As String, ByVal con As SqlConnection, ByVal legal As Legal)
        Try
            ConversionStorage.DataController.legals.StoreLegal(legal)
        Catch ex As Exception
            ConversionLogWriter.LogError(legal.DocID, DocNum, ConversionSections.Legals, "Exception occurred writing the legal for document: " & DocNum, ex, "Exception")
        End Try

    End Sub

    ''' <summary>
    ''' Stores the related-document link; a failure is logged under Related against relatedDoc.DocID
    ''' and not rethrown.
    ''' </summary>
    Public Sub InsertRelatedDoc(ByVal DocNum As String, ByVal con As SqlConnection, ByVal relatedDoc As RelatedDocument)
        Try
            ConversionStorage.DataController.relatedDocs.StoreRelatedDoc(relatedDoc)
        Catch ex As Exception
            ConversionLogWriter.LogError(relatedDoc.DocID, DocNum, ConversionSections.Related, "Exception occurred writing the related info for document: " & DocNum, ex, "Exception")
        End Try

    End Sub

    ''' <summary>
    ''' Stores the image record; a failure is logged under Images against image.DocID and not
    ''' rethrown.
    ''' </summary>
    Public Sub InsertImage(ByVal DocNum As String, ByVal con As SqlConnection, ByVal image As Image)
        Try
            ConversionStorage.DataController.Images.StoreImage(image)
        Catch ex As Exception
            ConversionLogWriter.LogError(image.DocID, DocNum, ConversionSections.Images, "Exception occurred writing the image for document: " & DocNum, ex, "Exception")

        End Try

    End Sub

    ''' <summary>
    ''' Stores a party's address; a failure is logged under Parties against the given docID and not
    ''' rethrown.
    ''' </summary>
    Public Sub InsertPartyAddress(docID As Integer, docNum As String, con As SqlConnection, partyAddress As PartyAddress)
        Try
            ConversionStorage.DataController.PartyAddresses.StorePartyAddress(partyAddress)
        Catch ex As Exception
            ConversionLogWriter.LogError(docID, docNum, ConversionSections.Parties, "Exception occurred writing the party address for document: " & docNum, ex, "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' Default form: every run of whitespace, newlines included, collapses to one space.
    ''' </summary>
    Public Function RemoveExtraSpaces(ByVal text As String) As String
        Return RemoveExtraSpaces(text, False)
    End Function

    ''' <summary>
    ''' Remove extra spaces from the entered text. If not preserving newlines then all multiple
    ''' new lines will be converted to a single space. While this may or may not be things such as names
    ''' multiple lines would be troublesome, especially and AT CleanAddresses since it is designed
    ''' with the notion that an address is on a single line even though it may be comma delimited.
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="preserveNewlines">if false (default) newline characters are removed; otherwise, preserved</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RemoveExtraSpaces(ByVal text As String, ByVal preserveNewlines As Boolean) As String
        ' Trimming first keeps leading and trailing whitespace, newlines included, out of the
        ' result; text must not be Nothing.
        text = text.Trim()

        'Do Preserve the new lines? Newlines won't be preserved by the white space removal
        If preserveNewlines Then
            ' Splits on the platform newline and drops empty entries, so blank lines vanish before
            ' each line is cleaned on its own.
            Dim lines = text.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
            Dim fixedLines = New List(Of String)()

            For Each line As String In lines
                fixedLines.Add(RemoveExtraSpaces(line, False))
            Next

            text = String.Join(Environment.NewLine, fixedLines)
            ' A line made only of spaces trims to empty and leaves two newlines in a row after the
            ' join; this replaces such a pair with a single newline.
            Dim rgx = New System.Text.RegularExpressions.Regex(Environment.NewLine & Environment.NewLine & "+")
            text = rgx.Replace(text, Environment.NewLine)
        Else
            ' Any run of two or more whitespace characters becomes one space, so a  b gives a b,
            ' and a CR LF pair, being two characters, also becomes a space. A lone whitespace
            ' character, such as a single tab, stays as it is.
            Dim rgx As New System.Text.RegularExpressions.Regex("\s\s+")
            text = rgx.Replace(text, " ")
        End If

        Return text

    End Function

End Module
