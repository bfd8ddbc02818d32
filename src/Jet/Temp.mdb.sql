-- Temp\Temp.mdb: scratch tables of the statement screens. [Temp] hands out the numbers that name
-- the tables made at run time; [Save] is emptied with it. The build turns this text into the
-- SQLite file Temp/Temp.mdb.

CREATE TABLE [Temp] (
    [Number] INTEGER PRIMARY KEY AUTOINCREMENT
);

CREATE TABLE [Save] (
    [FDate] datetime,
    [TDate] datetime,
    [SMoney] nvarchar (255),
    [AMoney] nvarchar (255),
    [SName] nvarchar (255),
    [Text01] nvarchar (255),
    [Text02] nvarchar (255),
    [Text03] nvarchar (255),
    [Text04] nvarchar (255),
    [Text05] nvarchar (255),
    [Text06] nvarchar (255)
);
