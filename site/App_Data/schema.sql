-- Database schema of the Travel_System_Centralized admin pages (T-SQL, SQL Server).
-- Tables and columns are the ones the pages read and write; one administrator account.

CREATE TABLE [dbo].[ClientContactType] (
    [ClientContactTypeID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TypeName] NVARCHAR(100) NOT NULL,
    [Sort] INT NULL,
    [Show] BIT NOT NULL DEFAULT 1
);

CREATE TABLE [dbo].[UserLanguage] (
    [UserLanguageID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] INT NULL,
    [LanguageCode] NVARCHAR(10) NOT NULL,
    [UserID] INT NULL,
    [UserID_Add] INT NULL,
    [Date_Add] DATETIME NULL,
    [UserID_Edit] INT NULL,
    [Date_Edit] DATETIME NULL
);

CREATE TABLE [dbo].[Client] (
    [ClientID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] INT NULL,
    [RegisteredFromApplicationID] INT NOT NULL,
    [ClientName] NVARCHAR(255) NOT NULL,
    [ClientCityID] INT NOT NULL,
    [ClientMail] NVARCHAR(255) NOT NULL,
    [RegisterDate] DATETIME NULL,
    [UserID] INT NOT NULL,
    [UserID_Add] INT NULL,
    [Date_Add] DATETIME NULL,
    [UserID_Edit] INT NULL,
    [Date_Edit] DATETIME NULL
);

CREATE TABLE [dbo].[SiteManagement] (
    [SiteManagementID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TitleEN] NVARCHAR(255) NULL,
    [TitleAR] NVARCHAR(255) NULL,
    [ViewsEN] INT NULL,
    [ViewsAR] INT NULL,
    [SortEN] INT NULL,
    [SortAR] INT NULL
);

CREATE TABLE [dbo].[Users] (
    [UserID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Username] NVARCHAR(50) NOT NULL UNIQUE,
    [Password] NVARCHAR(50) NOT NULL,
    [FullName] NVARCHAR(100) NULL,
    [UserLevel] INT NOT NULL DEFAULT 0,
    [CompanyID] INT NULL
);

CREATE TABLE [dbo].[Company] (
    [CompanyID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] NVARCHAR(255) NULL
);

CREATE TABLE [dbo].[City] (
    [CityID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] NVARCHAR(255) NULL
);

CREATE TABLE [dbo].[Application] (
    [ApplicationID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationName] NVARCHAR(255) NULL
);

-- Rights of the user levels other than -1 (administrator), per table: a bit mask of
-- add 1, delete 2, edit 4, list 8, view 32.
CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] INT NOT NULL,
    [TableName] NVARCHAR(255) NOT NULL,
    [Permission] INT NOT NULL,
    PRIMARY KEY ([UserLevelID], [TableName])
);

-- The administrator account (user level -1).
INSERT INTO [dbo].[Users] ([Username], [Password], [FullName], [UserLevel], [CompanyID])
VALUES (N'admin', N'admin', N'Administrator', -1, 1);
