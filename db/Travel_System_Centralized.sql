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

CREATE TABLE [CompanyFAQ] ([FAQID] INTEGER PRIMARY KEY, [CompanyID] INT, [FAQName_Unused] NVARCHAR(100), [Sort] INT, [Show] BIT NOT NULL, [ApplicationIDs] NVARCHAR(255));
INSERT INTO [CompanyFAQ] VALUES (1, 1, 'How do I book a trip?', 1, 1, '1'), (2, 1, 'Can I cancel a booking?', 2, 1, '1,2'), (3, 2, 'Where is my ticket?', 1, 1, '2'), (4, 2, 'How do I pay?', 2, 0, '1,2');
CREATE TABLE [LogUsers] ([Id] INTEGER PRIMARY KEY, [DateTime] DATETIME, [Script] NVARCHAR(255), [User] NVARCHAR(255), [Action] NVARCHAR(255), [Table] NVARCHAR(255), [Field] NVARCHAR(255), [KeyValue] NTEXT, [OldValue] NTEXT, [NewValue] NTEXT);
INSERT INTO [LogUsers] VALUES (1, '2026-03-01 09:00:00', 'ClientContactedit.aspx', 'admin', 'U', 'ClientContact', 'Contact', '1', 'old@example.com', 'new@example.com'),
	(2, '2026-03-02 10:30:00', 'ClientContactedit.aspx', 'admin', 'U', 'ClientContact', 'IsActive', '2', '1', '0');
