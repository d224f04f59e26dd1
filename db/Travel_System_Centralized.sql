-- Schema and seed data of the site's database (SQLite, through the SQL Server stand-in)

CREATE TABLE [Users] ([UserID] INTEGER PRIMARY KEY, [UserName] NVARCHAR(50) NOT NULL UNIQUE, [Password] NVARCHAR(50) NOT NULL, [FullName] NVARCHAR(100), [UserLevelID] INT NOT NULL);
CREATE TABLE [UserLevelPermissions] ([UserLevelID] INT NOT NULL, [TableName] NVARCHAR(100) NOT NULL, [Permission] INT NOT NULL, PRIMARY KEY ([UserLevelID], [TableName]));
CREATE TABLE [Company] ([CompanyID] INTEGER PRIMARY KEY, [Name_Unused] NVARCHAR(100));
CREATE TABLE [Application] ([ApplicationID] INTEGER PRIMARY KEY, [ApplicationName] NVARCHAR(100));
CREATE TABLE [Client] ([ClientID] INTEGER PRIMARY KEY, [ClientName] NVARCHAR(100));
CREATE TABLE [ClientContactType] ([ClientContactTypeID] INTEGER PRIMARY KEY, [TypeName] NVARCHAR(50));
CREATE TABLE [ClientContact] ([ClientContactID] INTEGER PRIMARY KEY, [CompanyID] INT, [RegisteredFromApplicationID] INT, [ClientID] INT, [ClientContactTypeID] INT, [Contact] NVARCHAR(100), [IsActive] BIT, [Sort] INT, [CreateDate] DATETIME);

-- User levels: -1 administrator (every permission); 1 staff.
-- Permission bits: 1 list, 2 view, 4 add, 8 edit, 16 delete.
INSERT INTO [Users] VALUES (1, 'admin', 'admin123', 'Site Administrator', -1);
INSERT INTO [Users] VALUES (2, 'staff', 'staff123', 'Staff Member', 1);
INSERT INTO [UserLevelPermissions] VALUES (1, 'ClientContact', 3);

INSERT INTO [Company] VALUES (1, 'Blue Sky Travel'), (2, 'Sunrise Tours');
INSERT INTO [Application] VALUES (1, 'Booking Portal'), (2, 'Mobile App');
INSERT INTO [Client] VALUES (1, 'Alice Brown'), (2, 'Bob Green'), (3, 'Carol White');
INSERT INTO [ClientContactType] VALUES (1, 'Email'), (2, 'Phone');
WITH RECURSIVE [n]([i]) AS (SELECT 1 UNION ALL SELECT [i] + 1 FROM [n] WHERE [i] < 45)
INSERT INTO [ClientContact] ([CompanyID], [RegisteredFromApplicationID], [ClientID], [ClientContactTypeID], [Contact], [IsActive], [Sort], [CreateDate])
SELECT 1 + [i] % 2, 2 - [i] % 2, 1 + [i] % 3, CASE WHEN [i] = 45 THEN NULL ELSE 1 + [i] % 2 END, printf('contact%02d@example.com', [i]), [i] % 2, [i], printf('2026-03-%02d 09:%02d:00', 1 + [i] % 28, [i]) FROM [n];

CREATE TABLE [ApplicationServices] ([ApplicationServiceID] INTEGER PRIMARY KEY, [ApplicationID] INT, [ServiceName] NVARCHAR(100), [ServiceDescription] NVARCHAR(500));
CREATE TABLE [Currency] ([CurrencyID] INTEGER PRIMARY KEY, [Name_Unused] NVARCHAR(50));
CREATE TABLE [CompanyApplicationServices] ([ComAppServ_ID] INTEGER PRIMARY KEY, [CompanyID] INT, [ApplicationID] INT, [ApplicationServiceID] INT, [FromDate] DATETIME, [ToDate] DATETIME, [Notes] NVARCHAR(500), [IsActive] BIT, [Price] DECIMAL(18,2), [CurrencyID] INT, [IsPaid] BIT, [PayDate] DATETIME, [Email] NVARCHAR(100), [UserID_Add] INT, [Date_Add] DATETIME, [UserID_Edit] INT, [Date_Edit] DATETIME);
CREATE TABLE [CompanyApplicationServices_Archive] ([ID] INTEGER PRIMARY KEY, [ComAppServ_ID] INT, [CompanyID] INT, [ApplicationID] INT, [ApplicationServiceID] INT, [FromDate] DATETIME, [ToDate] DATETIME, [Notes] NVARCHAR(500), [IsActive] BIT, [Price] DECIMAL(18,2), [CurrencyID] INT, [IsPaid] BIT, [PayDate] DATETIME, [Email] NVARCHAR(100), [UserID_Add] INT, [Date_Add] DATETIME, [UserID_Edit] INT, [Date_Edit] DATETIME, [Action] NVARCHAR(20), [ActionDate] DATETIME);

INSERT INTO [ApplicationServices] VALUES (1, 2, 'Hotel Booking', 'Book hotel rooms from the app'), (2, 1, 'Flight Search', 'Search and compare flights'), (3, NULL, 'Car Rental', NULL);
INSERT INTO [Currency] VALUES (1, 'Euro'), (2, 'US Dollar');
INSERT INTO [CompanyApplicationServices] VALUES (1, 1, 2, 1, '2026-01-05 00:00:00', '2026-12-31 00:00:00', 'Yearly plan', 1, 120.5, 2, 1, '2026-01-10 00:00:00', 'billing@bluesky.example', 1, '2026-01-05 08:30:00', 2, '2026-02-01 17:45:10');
INSERT INTO [CompanyApplicationServices_Archive] VALUES
 (1, 1, 1, 2, 1, '2026-01-05 00:00:00', '2026-12-31 00:00:00', 'Yearly plan', 1, 99.75, 1, 0, '2026-01-10 00:00:00', NULL, 1, '2026-01-05 08:30:00', 2, '2026-02-01 17:45:10', 'Update', '2026-02-01 17:45:10'),
 (2, 1, NULL, NULL, NULL, NULL, NULL, NULL, 0, NULL, NULL, 1, NULL, 'archive@sunrise.example', NULL, NULL, NULL, NULL, 'Delete', '2026-02-03 09:00:00');
CREATE TABLE [AgentsDictionary] ([AgentID] INTEGER PRIMARY KEY, [LanguageID] INT, [AgentName] NVARCHAR(100));
CREATE TABLE [CompanyBranchDictionary] ([BranchID] INT NOT NULL, [LanguageID] INT NOT NULL, [Name] NVARCHAR(100), [Address] NVARCHAR(200), [UserID_Add] INT, [Date_Add] DATETIME, [UserID_Edit] INT, [Date_Edit] DATETIME, PRIMARY KEY ([BranchID], [LanguageID]));
INSERT INTO [CompanyBranchDictionary] VALUES (1, 1, 'Head Office', '12 Harbour Road', 1, '2026-01-05 08:30:00', 2, '2026-02-10 17:45:00'),
 (1, 2, 'Siege', '12 Route du Port', 2, '2026-01-06 09:00:00', NULL, NULL),
 (2, 1, 'City Branch', '4 Market Street', 1, '2026-01-07 10:15:00', NULL, NULL),
 (3, 1, 'Airport Desk', 'Terminal 2', 1, '2026-01-08 11:00:00', NULL, NULL),
 (3, 2, 'Comptoir Aeroport', 'Terminal 2', 1, '2026-01-08 11:05:00', NULL, NULL);
CREATE TABLE [UserLanguage] ([UserLanguageID] INTEGER PRIMARY KEY, [CompanyID] INT, [LanguageCode] NVARCHAR(10), [UserID] INT, [UserID_Add] INT, [Date_Add] DATETIME, [UserID_Edit] INT, [Date_Edit] DATETIME);
INSERT INTO [UserLanguage] VALUES (1, 1, 'en', 1, 1, '2026-01-05 08:30:00', NULL, NULL), (2, 1, 'fr', 2, 1, '2026-01-05 08:31:00', NULL, NULL);
CREATE TABLE [CompanyFAQ] ([FAQID] INTEGER PRIMARY KEY, [CompanyID] INT, [FAQName_Unused] NVARCHAR(100), [Sort] INT, [Show] BIT NOT NULL, [ApplicationIDs] NVARCHAR(255));
INSERT INTO [CompanyFAQ] VALUES (1, 1, 'How do I book a trip?', 1, 1, '1'), (2, 1, 'Can I cancel a booking?', 2, 1, '1,2'), (3, 2, 'Where is my ticket?', 1, 1, '2'), (4, 2, 'How do I pay?', 2, 0, '1,2');
CREATE TABLE [LogUsers] ([Id] INTEGER PRIMARY KEY, [DateTime] DATETIME, [Script] NVARCHAR(255), [User] NVARCHAR(255), [Action] NVARCHAR(255), [Table] NVARCHAR(255), [Field] NVARCHAR(255), [KeyValue] NTEXT, [OldValue] NTEXT, [NewValue] NTEXT);
INSERT INTO [LogUsers] VALUES (1, '2026-03-01 09:00:00', 'ClientContactedit.aspx', 'admin', 'U', 'ClientContact', 'Contact', '1', 'old@example.com', 'new@example.com'),
	(2, '2026-03-02 10:30:00', 'ClientContactedit.aspx', 'admin', 'U', 'ClientContact', 'IsActive', '2', '1', '0');
