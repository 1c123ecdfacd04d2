CREATE TABLE dbo.Category (
	CategoryID int IDENTITY (1, 1) NOT NULL,
	GroupID int NOT NULL,
	TypeID int NOT NULL,
	ParentID int NOT NULL DEFAULT (0),
	CategoryName nvarchar (100) NOT NULL,
	CategoryDesc nvarchar (300) NULL,
	DateCreated datetime NULL
);
CREATE TABLE dbo.Coin (
	CoinID int IDENTITY (1, 1) NOT NULL,
	GroupID int NOT NULL,
	AccountID int NOT NULL,
	CategoryID int NOT NULL,
	TypeID int NULL,
	Description varchar (500) NULL,
	PurchasePrice money NULL,
	CurrentValue money NULL,
	CoinYear int NOT NULL,
	CoinMint varchar (2) NOT NULL DEFAULT (''),
	CoinOther varchar (25) NULL,
	ConditionID int NOT NULL,
	ConditionBasisID int NOT NULL,
	LocationID int NOT NULL,
	Quantity int NOT NULL DEFAULT (1),
	QtyType int NOT NULL,
	PurchUnitID int NULL,
	CurrentUnitID int NULL,
	PurchVendorID int NULL,
	PurchDate datetime NULL,
	CurrentDate datetime NULL,
	PurchPO varchar (20) NULL,
	ID varchar (20) NULL,
	Wanted bit NOT NULL DEFAULT (0),
	ForSale bit NOT NULL DEFAULT (0),
	DateCreated datetime NULL,
	DateUpdated datetime NULL
);
CREATE TABLE dbo.CoinImage (
	CoinImageID int IDENTITY (1, 1) NOT NULL,
	CoinID int NOT NULL,
	Slot int NOT NULL,
	FileName varchar (50) NULL,
	Description varchar (50) NULL,
	FileImage image NULL,
	ImageSize int NULL,
	DateCreated datetime NULL,
	DateUpdated datetime NULL
);
CREATE TABLE dbo.Lookup (
	LookupID int IDENTITY (1, 1) NOT NULL,
	LookupCode varchar (50) NOT NULL,
	LookupName varchar (50) NOT NULL,
	LookupValue varchar (10) NOT NULL,
	SortOrder int NOT NULL DEFAULT (0),
	Notes varchar (200) NULL
);
CREATE TABLE dbo.Users (
	UserID int IDENTITY (1, 1) NOT NULL,
	FirstName varchar (20) NULL,
	LastName varchar (30) NULL,
	LoginName varchar (20) NOT NULL,
	Password varchar (20) NOT NULL,
	Enabled bit NOT NULL DEFAULT (1),
	DateCreated datetime NULL,
	DateUpdated datetime NULL
);
CREATE TABLE dbo.Links (
	LinkID int IDENTITY (1, 1) NOT NULL,
	LinkName varchar (50) NOT NULL,
	LinkURL varchar (100) NOT NULL,
	DateCreated datetime NULL
);
CREATE TABLE dbo.Vendor (
	VendorID int IDENTITY (1, 1) NOT NULL,
	CompanyName varchar (60) NOT NULL,
	Addr1 varchar (60) NOT NULL DEFAULT (''),
	Addr2 varchar (60) NOT NULL DEFAULT (''),
	City varchar (60) NOT NULL DEFAULT (''),
	State varchar (20) NOT NULL DEFAULT (''),
	Country varchar (20) NOT NULL DEFAULT (''),
	Phone varchar (20) NOT NULL DEFAULT (''),
	Fax varchar (20) NOT NULL DEFAULT (''),
	URL varchar (60) NOT NULL DEFAULT (''),
	AcctNum varchar (20) NOT NULL DEFAULT (''),
	Comments varchar (1000) NOT NULL DEFAULT (''),
	Contact1Name varchar (60) NOT NULL DEFAULT (''),
	Contact1Title varchar (30) NOT NULL DEFAULT (''),
	Contact1Phone varchar (20) NOT NULL DEFAULT (''),
	Contact1Cell varchar (20) NOT NULL DEFAULT (''),
	Contact1Email varchar (60) NOT NULL DEFAULT (''),
	Contact2Name varchar (60) NOT NULL DEFAULT (''),
	Contact2Title varchar (30) NOT NULL DEFAULT (''),
	Contact2Phone varchar (20) NOT NULL DEFAULT (''),
	Contact2Cell varchar (20) NOT NULL DEFAULT (''),
	Contact2Email varchar (60) NOT NULL DEFAULT (''),
	DateCreated datetime NULL,
	DateUpdated datetime NULL
)
