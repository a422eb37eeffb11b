-- Schema of the back office database (T-SQL). Run on a new database by the SQL Server stand-in.

CREATE TABLE ErrorLog (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Message nvarchar(max) NULL,
	Source nvarchar(200) NULL,
	UserName nvarchar(100) NULL,
	ErrorNumber int NULL,
	StackTrace nvarchar(max) NULL,
	ClassName nvarchar(100) NULL,
	Area nvarchar(100) NULL,
	LogDate datetime NULL
);
GO

-- Content: languages, settings, pages, the menu tree, page parts and their contents, news, FAQ, photos.
CREATE TABLE Language (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(50) NULL
);
GO
CREATE TABLE Configuration (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL,
	Value nvarchar(max) NULL,
	LangID tinyint NULL
);
GO
CREATE TABLE Page (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	RelationKey varchar(50) NULL,
	Name nvarchar(100) NULL,
	Title nvarchar(200) NULL,
	Description nvarchar(1000) NULL,
	Keywords nvarchar(1000) NULL,
	Style nvarchar(50) NULL,
	AddHeadTag nvarchar(max) NULL,
	LangID tinyint NULL,
	Image nvarchar(200) NULL
);
GO
CREATE TABLE Style (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL,
	MasterPage nvarchar(200) NULL
);
GO
CREATE TABLE Menu (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	PageID int NOT NULL,
	Parent int NOT NULL,
	IndexOrder int NOT NULL,
	Enabled bit NOT NULL
);
GO
CREATE TABLE Parts (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	PageID int NOT NULL,
	Name nvarchar(100) NULL
);
GO
CREATE TABLE PartContent (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	PartID int NOT NULL,
	ControlID int NOT NULL,
	IndexOrder int NULL
);
GO
CREATE TABLE HTMLContents (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	PartContentID int NOT NULL,
	Title nvarchar(500) NULL,
	Description nvarchar(max) NULL
);
GO
CREATE TABLE News (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Title nvarchar(500) NULL,
	Description nvarchar(max) NULL,
	FullImage nvarchar(200) NULL,
	ThumbImage nvarchar(200) NULL,
	StartDate datetime NULL,
	EndDate datetime NULL,
	Visable bit NOT NULL,
	LanguageID tinyint NULL
);
GO
CREATE TABLE FAQDetails (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	SectionID tinyint NULL,
	Question nvarchar(max) NULL,
	Answer nvarchar(max) NULL,
	AddedDate datetime NULL,
	Notes nvarchar(max) NULL,
	LanguageID tinyint NULL
);
GO
CREATE TABLE Photos (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Title nvarchar(200) NULL,
	FullImage nvarchar(200) NULL,
	ThumbImage nvarchar(200) NULL,
	CategoryID int NULL,
	Description nvarchar(max) NULL
);
GO

-- Security: back office users, roles (groups), controls and the rights on them.
CREATE TABLE Users (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	UserName nvarchar(50) NOT NULL UNIQUE,
	Password nvarchar(200) NULL,
	Email nvarchar(100) NULL,
	CreatedDate datetime NULL,
	LastLogin datetime NULL
);
GO
CREATE TABLE Roles (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(50) NULL
);
GO
CREATE TABLE Controls (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL
);
GO
CREATE TABLE Rights (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(50) NULL,
	Description nvarchar(200) NULL
);
GO
CREATE TABLE UserRoles (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	RoleID int NOT NULL,
	UserID int NOT NULL
);
GO
CREATE TABLE UserRights (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	UserID int NOT NULL,
	ControlID int NOT NULL
);
GO
CREATE TABLE RolesRights (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	RoleID int NOT NULL,
	ControlID int NOT NULL
);
GO

-- Shop (products, categories, images, packages), polls and the VELVIRA mailer (T-SQL).
-- Names are spelled as the code spells them (ProductIamges, Lastname, Subscriber_ID, fullAttach ...).
CREATE TABLE ProductCategories (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(200) NULL,
	Description nvarchar(max) NULL,
	ImagePath nvarchar(300) NULL,
	LangID tinyint NULL
);
GO
CREATE TABLE Products (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(200) NULL,
	CatID int NULL,
	Price decimal(18,2) NULL,
	ImagePath nvarchar(300) NULL,
	IsPackage bit NOT NULL DEFAULT 0,
	SmallDesc nvarchar(1000) NULL,
	Description nvarchar(max) NULL,
	Features nvarchar(max) NULL,
	Article nvarchar(max) NULL
);
GO
-- A package is a product (IsPackage = 1); each row links it (PackageID) to one of its products.
CREATE TABLE Packages (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	PackageID int NOT NULL,
	ProductID int NOT NULL
);
GO
CREATE TABLE ProductIamges (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	ProductID int NOT NULL,
	ImagePath nvarchar(300) NULL
);
GO
CREATE TABLE VoteQuestions (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Question nvarchar(500) NULL,
	Notes nvarchar(1000) NULL,
	StartDate datetime NULL,
	EndDate datetime NULL,
	Active bit NOT NULL DEFAULT 0
);
GO
CREATE TABLE VoteAnswers (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	QuestionID int NOT NULL,
	Answer nvarchar(500) NULL,
	Votes int NOT NULL DEFAULT 0
);
GO
-- Countries of the forms' ddlCountries (text and value: Name).
CREATE TABLE Country (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NOT NULL
);
GO
-- One row per Type: 'En', 'Ar' (subscriber auto-reply), 'EnThanks', 'ArThanks' (thank-you text, RespondFrom = admin address).
-- RespondPersonalize, Title, FirstName hold 'Yes'/'No'; fullAttach is a comma-separated list of file paths ('' = none).
CREATE TABLE VELVIRA_AutoRespond (
	AutoRespondID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Type nvarchar(20) NOT NULL,
	RespondFrom nvarchar(200) NULL,
	DisplayName nvarchar(200) NULL,
	RespondSubject nvarchar(300) NULL,
	RespondPersonalize nvarchar(10) NULL,
	Title nvarchar(10) NULL,
	FirstName nvarchar(10) NULL,
	Greeting nvarchar(200) NULL,
	RespondBody nvarchar(max) NULL,
	fullAttach nvarchar(max) NOT NULL DEFAULT ''
);
GO
-- Language_ID refers to Language.ID; Active holds 'Yes'/'No'. No column may be named ID (manageCategories joins Language and filters on bare ID).
CREATE TABLE VELVIRA_Categories (
	CategoryID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	CategoryName nvarchar(200) NOT NULL,
	Language_ID int NOT NULL,
	Active nvarchar(10) NOT NULL DEFAULT 'Yes'
);
GO
CREATE TABLE VELVIRA_Contacts (
	ContactID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Title nvarchar(50) NULL,
	FirstName nvarchar(100) NULL,
	Lastname nvarchar(100) NULL,
	Company nvarchar(200) NULL,
	Telephone nvarchar(50) NULL,
	Fax nvarchar(50) NULL,
	Email nvarchar(200) NULL,
	Address1 nvarchar(300) NULL,
	Address2 nvarchar(300) NULL,
	City nvarchar(100) NULL,
	State nvarchar(100) NULL,
	Postal nvarchar(50) NULL,
	Country nvarchar(100) NULL,
	IPAddress nvarchar(200) NULL,
	CreatedDate datetime NULL
);
GO
CREATE TABLE VELVIRA_ContactsHistory (
	ContactHistoryID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	FirstName nvarchar(100) NULL,
	Lastname nvarchar(100) NULL,
	Company nvarchar(200) NULL,
	Telephone nvarchar(50) NULL,
	Fax nvarchar(50) NULL,
	Email nvarchar(200) NULL,
	Comment nvarchar(max) NULL,
	Address1 nvarchar(300) NULL,
	Address2 nvarchar(300) NULL,
	City nvarchar(100) NULL,
	State nvarchar(100) NULL,
	Postal nvarchar(50) NULL,
	Country nvarchar(100) NULL,
	IPAddress nvarchar(200) NULL,
	CreatedDate datetime NULL
);
GO
CREATE TABLE VELVIRA_Subscribers (
	SubscriberID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Title nvarchar(50) NULL,
	FirstName nvarchar(100) NULL,
	Lastname nvarchar(100) NULL,
	Company nvarchar(200) NULL,
	Telephone nvarchar(50) NULL,
	Fax nvarchar(50) NULL,
	EmailAddress nvarchar(200) NOT NULL,
	Comment nvarchar(max) NULL,
	Address1 nvarchar(300) NULL,
	Address2 nvarchar(300) NULL,
	City nvarchar(100) NULL,
	State nvarchar(100) NULL,
	Postal nvarchar(50) NULL,
	Country nvarchar(100) NULL,
	IPAddress nvarchar(200) NULL,
	Confirmed bit NOT NULL DEFAULT 0,
	CreatedDate datetime NULL
);
GO
CREATE TABLE VELVIRA_SubscriberCategory (
	Subscriber_ID int NOT NULL,
	Category_ID int NOT NULL,
	PRIMARY KEY (Subscriber_ID, Category_ID)
);
GO
CREATE TABLE VELVIRA_Templates (
	TemplateID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	TemplateName nvarchar(200) NOT NULL,
	TemplateBody nvarchar(max) NULL
);
GO
-- Sent newsletters; NewsAttach and NewsBody must not be NULL (NewsDetails compares them with "").
CREATE TABLE VELVIRA_NewsHistory (
	NewsID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NewsFrom nvarchar(200) NULL,
	NewsTo nvarchar(max) NULL,
	NewsSubject nvarchar(300) NULL,
	NewsBody nvarchar(max) NULL,
	NewsAttach nvarchar(max) NULL
);
GO
