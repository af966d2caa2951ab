-- Schema and seed data of the database Travel_System_Centralized (T-SQL)

CREATE TABLE [dbo].[Application] (
	[ApplicationID] INT IDENTITY(1,1) PRIMARY KEY,
	[ApplicationName] NVARCHAR(100) NOT NULL
);

CREATE TABLE [dbo].[ApplicationDetails] (
	[DetailsID] INT IDENTITY(1,1) PRIMARY KEY,
	[ApplicationID] INT NOT NULL,
	[Tittle_AR] NVARCHAR(255) NOT NULL,
	[Tittle_EN] NVARCHAR(255) NULL,
	[TabName_AR] NVARCHAR(255) NOT NULL,
	[TabName_EN] NVARCHAR(255) NULL,
	[Photo] NVARCHAR(255) NULL,
	[PhotoCaption_AR] NVARCHAR(255) NULL,
	[PhotoCaption_EN] NVARCHAR(255) NULL,
	[Description_AR] NVARCHAR(MAX) NULL,
	[Description_EN] NVARCHAR(MAX) NULL,
	[Sort] INT NOT NULL,
	[Show] BIT NOT NULL,
	[UserID_Add] INT NULL,
	[Date_Add] DATETIME NULL,
	[UserID_Edit] INT NULL,
	[Date_Edit] DATETIME NULL
);

CREATE TABLE [dbo].[UserType] (
	[UserTypeID] INT IDENTITY(1,1) PRIMARY KEY,
	[UserTypeName] NVARCHAR(50) NULL,
	[Sort] INT NULL,
	[Show] BIT NULL
);

CREATE TABLE [dbo].[Users] (
	[UserID] INT IDENTITY(1,1) PRIMARY KEY,
	[UserName] NVARCHAR(50) NOT NULL,
	[Password] NVARCHAR(50) NOT NULL,
	[FullName] NVARCHAR(100) NULL,
	[UserTypeID] INT NOT NULL
);

-- Rights of a user type on a table
CREATE TABLE [dbo].[UserTypePermissions] (
	[UserTypeID] INT NOT NULL,
	[TableName] NVARCHAR(100) NOT NULL,
	[CanAdd] BIT NOT NULL,
	[CanEdit] BIT NOT NULL,
	PRIMARY KEY ([UserTypeID], [TableName])
);

INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES (N'Hajj'), (N'Umrah');

INSERT INTO [dbo].[UserType] ([UserTypeName], [Sort], [Show]) VALUES (N'Administrator', 1, 1), (N'Editor', 2, 1);

INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserTypeID]) VALUES
	(N'admin', N'admin123', N'Administrator', 1),
	(N'editor', N'editor123', N'Editor without edit right', 2);

INSERT INTO [dbo].[UserTypePermissions] ([UserTypeID], [TableName], [CanAdd], [CanEdit]) VALUES
	(1, N'ApplicationDetails', 1, 1),
	(1, N'UserType', 1, 1),
	(2, N'ApplicationDetails', 1, 0),
	(2, N'UserType', 0, 0);

INSERT INTO [dbo].[ApplicationDetails] ([ApplicationID], [Tittle_AR], [Tittle_EN], [TabName_AR], [TabName_EN], [Photo], [PhotoCaption_AR], [PhotoCaption_EN], [Description_AR], [Description_EN], [Sort], [Show], [UserID_Add], [Date_Add]) VALUES
	(1, N'مناسك الحج', N'Hajj rites', N'المناسك', N'Rites', N'kaaba.jpg', N'الكعبة', N'The Kaaba', N'وصف', N'Description', 1, 1, 1, '2026-01-10 09:30:00'),
	(2, N'العمرة', N'Umrah', N'العمرة', N'Umrah', NULL, NULL, NULL, NULL, NULL, 2, 0, 1, '2026-01-11 10:00:00');
