-- The destination document database: every table that BraneRa and the ConversionStorage
-- library read or write. ConversionLog and ConversionKey are created by frmMain.Convert.
CREATE TABLE Departments ([DeptID] int IDENTITY(1,1) NOT NULL, [DeptName] varchar(50));
CREATE TABLE Users ([UserID] int IDENTITY(1,1) NOT NULL, [UserName] varchar(50));
CREATE TABLE Customers ([CustomerID] int IDENTITY(1,1) NOT NULL, [Name] varchar(50));
CREATE TABLE States ([StateID] int IDENTITY(1,1) NOT NULL, [Name] varchar(50), [Abbreviation] varchar(2));
CREATE TABLE ZipCodes ([Zip] varchar(10), [City] varchar(50), [State] varchar(2));
CREATE TABLE Cities ([CityID] int IDENTITY(1,1) NOT NULL, [CityName] varchar(50), [CityCode] varchar(15));
CREATE TABLE Subdivisions ([SubdivisionID] int IDENTITY(1,1) NOT NULL, [SubdivisionName] varchar(100), [SubCode] varchar(15));
CREATE TABLE BookTypes ([BookTypeID] int IDENTITY(1,1) NOT NULL, [TypeName] varchar(50));
CREATE TABLE FeeStructures ([FeeStructureID] int IDENTITY(1,1) NOT NULL, [Name] varchar(50));
CREATE TABLE Options ([OptionID] int IDENTITY(1,1) NOT NULL, [OptionKey] varchar(50), [OptionValue] varchar(255));
CREATE TABLE Instruments ([InstrumentID] int IDENTITY(1,1) NOT NULL, [Name] varchar(50), [Code] varchar(15),
    [BookTypeID] int, [FeeStructureID] int, [Party1] varchar(50), [Party2] varchar(50));
CREATE TABLE Documents ([DocID] int IDENTITY(1,1) NOT NULL, [DocNumber] varchar(50), [RecordDateTime] datetime,
    [DocDate] datetime, [DepartmentID] int, [Consideration] decimal(19,4), [Notes] varchar(MAX), [CreatorID] int,
    [DateCreated] datetime, [DateModified] datetime, [DateReturned] datetime, [DateValidated] datetime, [Pages] int,
    [CustomerID] int, [UCCDesc] varchar(MAX), [ReturnTo] varchar(50), [ReturnAddress1] varchar(50),
    [ReturnAddress2] varchar(50), [ReturnCity] varchar(50), [ReturnState] varchar(50), [ReturnZip] varchar(10),
    [FileNumber] varchar(50), [OldDocNumber] varchar(50), [Paid] bit, [eVendorID] int, [ReceivedFrom] varchar(50),
    [TitleNumber] varchar(50), [ReleasedBy] varchar(50), [ReceiptID] int, [LastModID] int);
CREATE TABLE DocInstruments ([DocID] int, [InstrumentID] int, [Book] varchar(20), [Page] varchar(20));
CREATE TABLE Receipts ([ReceiptID] int IDENTITY(1,1) NOT NULL, [ReceiptNumber] varchar(20), [ReceiptDateTime] datetime,
    [Memo] varchar(255), [CustomerID] int, [CustomerName] varchar(50), [Amount] decimal(19,4));
CREATE TABLE ReceiptItems ([ReceiptItemID] int IDENTITY(1,1) NOT NULL, [ReceiptID] int, [DocID] int, [InstrumentID] int,
    [ChargeTotal] decimal(19,4));
CREATE TABLE Transactions ([TransactionID] int IDENTITY(1,1) NOT NULL, [ReceiptID] int, [ReceiptItemID] int, [DocID] int,
    [AccountID] int, [Amount] decimal(19,4), [PaymentType] varchar(20));
CREATE TABLE EventLogs ([EventLogID] int IDENTITY(1,1) NOT NULL, [Title] varchar(50), [Details] varchar(255), [ItemType] int,
    [EventDateTime] datetime, [UserID] int, [ItemID] int, [WorkStation] varchar(50));
CREATE TABLE Parties ([PartyID] int IDENTITY(1,1) NOT NULL, [DocID] int, [PartyName] varchar(70), [PartyType] int,
    [SortOrder] int);
CREATE TABLE PartyAddresses ([AddressID] int IDENTITY(1,1) NOT NULL, [PartyID] int, [Address1] varchar(100),
    [Address2] varchar(100), [City] varchar(50), [State] varchar(50), [Zip] varchar(10));
CREATE TABLE Legals ([LegalID] int IDENTITY(1,1) NOT NULL, [DocID] int, [AbstractNumber] int, [Block] varchar(50),
    [CityID] int, [Custom1] varchar(50), [Custom2] varchar(50), [Custom3] varchar(50), [LegalCompare] bigint,
    [LegalSort] int, [Lot] varchar(50), [Notes] varchar(MAX), [Page] int, [Rge] varchar(10), [Sec] varchar(50),
    [SubdivisionID] int, [SurveyName] varchar(100), [Twp] varchar(10));
CREATE TABLE RelatedDocs ([RelatedID] int IDENTITY(1,1) NOT NULL, [DocID] int, [RelatedDocID] int,
    [RelatedDocNumber] varchar(50), [RelatedBook] varchar(20), [RelatedPage] varchar(20), [SortOrder] int);
CREATE TABLE Images ([ImageID] int IDENTITY(1,1) NOT NULL, [DocID] int, [FileName] varchar(255), [PageNumber] int,
    [RelativePath] varchar(255));
CREATE TABLE Titles ([TitleID] int IDENTITY(1,1) NOT NULL, [TitleNumber] varchar(50), [IssueDate] datetime, [Cancelled] bit);
CREATE TABLE TitleLiens ([LienID] int IDENTITY(1,1) NOT NULL, [TitleID] int);
CREATE TABLE MarriageRaces ([RaceID] int IDENTITY(1,1) NOT NULL, [Race] varchar(50));
CREATE TABLE MarriageEndReasons ([ReasonID] int IDENTITY(1,1) NOT NULL, [Reason] varchar(50));
CREATE TABLE MarriageLicenses ([LicenseID] int IDENTITY(1,1) NOT NULL, [DocID] int, [ReceiptID] int,
    [LicenseNumber] varchar(50), [IssuedBy] int, [IssueDate] datetime, [ApplicationDate] datetime,
    [IssuedByCounty] varchar(50), [IssuedByTitle] varchar(50), [CeremonyCounty] varchar(50), [CeremonyCity] varchar(50),
    [CeremonyState] int, [CeremonyType] varchar(50), [RecordedDocID] int, [AreApplicantsRelated] bit,
    [HowRelated] varchar(100), [MarriageLocation] varchar(100), [RecordedByTitle] varchar(50), [MarriageDate] datetime,
    [ResidenceStreet] varchar(100), [ResidenceCity] varchar(50), [ResidenceState] int, [ResidenceZip] varchar(10),
    [RecordedDate] datetime);
CREATE TABLE MarriageParties ([PartyID] int IDENTITY(1,1) NOT NULL, [LicenseID] int, [Type] int, [LastName] varchar(50),
    [FirstName] varchar(50), [MiddleName] varchar(50), [MarriageCount] int, [CourtType] varchar(50), [ProofTypeID] int,
    [ResidenceCounty] varchar(50), [BirthPlace] varchar(100), [DOB] datetime, [POB] int, [RaceID] int,
    [DateEnded] datetime, [EndReasonID] int, [MaidenName] varchar(50), [MaritalStatus] varchar(50),
    [ProofDescription] varchar(100), [MaritalStatusID] int, [SSN] varchar(11), [PreviousMarriageLocation] varchar(100),
    [FatherBirthLocation] varchar(100), [FatherName] varchar(100), [FatherPOB] int, [MotherBirthLocation] varchar(100),
    [MotherName] varchar(100), [MotherPOB] int, [Street] varchar(100), [City] varchar(50), [State] int, [Zip] varchar(10),
    [AltCity] varchar(50), [AltCounty] varchar(50), [BirthName] varchar(50), [AltFirstName] varchar(50),
    [AltMiddleName] varchar(50), [AltLastName] varchar(50), [FelonyLocation] varchar(100), [HasFelonyConviction] bit);
CREATE TABLE MarriagePartyParents ([ParentID] int IDENTITY(1,1) NOT NULL, [PartyID] int, [FullName] varchar(150),
    [FirstName] varchar(50), [MiddleName] varchar(50), [LastName] varchar(50), [City] varchar(100),
    [Location] varchar(100), [State] int, [POB] int, [Type] int);
