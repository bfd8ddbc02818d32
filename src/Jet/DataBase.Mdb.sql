-- DataBase.Mdb: the program's own settings beside POS.exe (language, server, toolbar, the list of
-- company databases). The build turns this text into the SQLite file DataBase.Mdb.

-- The one settings row: Lang 0 Arabic / 1 English; SType 2 = MySQL, on this computer as user pos.
CREATE TABLE [ConnectionToServer] (
    [Lang] int,
    [SType] int,
    [OnLocalComputer] bit NOT NULL DEFAULT 0,
    [OnComputerServer] bit NOT NULL DEFAULT 0,
    [ServerIPAddress] nvarchar (50),
    [UserName] nvarchar (50),
    [UserPassword] nvarchar (50),
    [ServerName] nvarchar (255)
);
INSERT INTO [ConnectionToServer] VALUES (1, 2, 1, 0, '127.0.0.1', 'pos', 'pos', '');

-- The server that Import and Export read from and write to.
CREATE TABLE [ConnectionImport] (
    [SType] int,
    [OnLocalComputer] bit NOT NULL DEFAULT 0,
    [OnComputerServer] bit NOT NULL DEFAULT 0,
    [ServerIPAddress] nvarchar (50),
    [UserName] nvarchar (50),
    [UserPassword] nvarchar (50),
    [ServerName] nvarchar (255)
);
INSERT INTO [ConnectionImport] VALUES (2, 1, 0, '127.0.0.1', 'pos', 'pos', '');

-- The main toolbar buttons, numbered 1 to 9 without gaps: width (0 hides the button) and caption,
-- Tool_ for Arabic and Def_Tool_ for English.
CREATE TABLE [Tools] (
    [Serial_Number] int PRIMARY KEY,
    [Tool_Name] nvarchar (50),
    [Tool_Width] int NOT NULL DEFAULT 0,
    [Tool_Caption2] nvarchar (50),
    [Def_Tool_Width] int NOT NULL DEFAULT 0,
    [Def_Tool_Caption2] nvarchar (50)
);
INSERT INTO [Tools] VALUES (1, 'ToolF2', 80, 'قاعدة البيانات', 80, 'Database');
INSERT INTO [Tools] VALUES (2, 'ToolI1', 80, 'طاولات', 80, 'Eat in');
INSERT INTO [Tools] VALUES (3, 'ToolI2', 80, 'سفري', 80, 'Takeaway');
INSERT INTO [Tools] VALUES (4, 'ToolI3', 80, 'توصيل', 80, 'Delivery');
INSERT INTO [Tools] VALUES (5, 'ToolS1', 80, 'نقاط البيع', 80, 'POS Table');
INSERT INTO [Tools] VALUES (6, 'ToolS31', 80, 'تفصيلي', 80, 'Detailed');
INSERT INTO [Tools] VALUES (7, 'ToolS32', 80, 'إجمالي', 80, 'Summary');
INSERT INTO [Tools] VALUES (8, 'ToolS33', 80, 'Z. Report', 80, 'Z. Report');
INSERT INTO [Tools] VALUES (9, 'ToolExit', 80, 'الخروج', 80, 'Exit');

-- The company databases: display name, database name (or file), default flag, engine (SType).
-- The Open dialog reads the columns by position, so their order stays.
CREATE TABLE [Files] (
    [Id] INTEGER PRIMARY KEY AUTOINCREMENT,
    [DataName] nvarchar (255),
    [FileName] nvarchar (255),
    [Type] bit NOT NULL DEFAULT 0,
    [SType] int
);
