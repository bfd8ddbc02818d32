-- Report\Report.mdb: the tables the report screens hand to the report viewer. The build turns this
-- text into the SQLite file Report/Report.mdb.

-- A product statement copied from its Temp.mdb table with INSERT ... SELECT *: the columns, in this
-- order, are those of Module3.Create_Tables layout 1.
CREATE TABLE [FrmIN24] (
    [Number] int,
    [NumInv] int,
    [RecInv] nvarchar (15),
    [CodeInv] tinyint,
    [NoInv] nvarchar (30),
    [Date] datetime,
    [Money] nvarchar (25),
    [RMoney] nvarchar (10),
    [SolM] float,
    [CodeA] nvarchar (9),
    [NameA] nvarchar (50),
    [CCode] nvarchar (20),
    [Customer] nvarchar (255),
    [NoteA] nvarchar (255),
    [Stock] nvarchar (50),
    [SGroup] nvarchar (50),
    [NumCodeI] int,
    [CodeI] nvarchar (20),
    [NameI] nvarchar (50),
    [Type] nvarchar (10),
    [Serial] nvarchar (30),
    [Note] nvarchar (50),
    [Mensure] nvarchar (50),
    [Color] nvarchar (50),
    [Discount] float,
    [VAT] float,
    [QtyIn] float,
    [QtyOut] float,
    [UPrice] float,
    [Total] float,
    [SolRet] float,
    [SSend] nvarchar (8),
    [Date1] datetime,
    [Date2] datetime,
    [Rased1] float,
    [Rased2] float
);

-- The heading of a printed statement.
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

-- Tables the Database Repair job empties (FrmMain.6.vb); nothing else here reads or writes them.
CREATE TABLE [ACC_A] ([Number] int);
CREATE TABLE [ACC_B] ([Number] int);
CREATE TABLE [ACC_D] ([Number] int);
CREATE TABLE [ACC_E] ([Number] int);
CREATE TABLE [ACC_K] ([Number] int);
CREATE TABLE [ACC_S] ([Number] int);
CREATE TABLE [ACC_T] ([Number] int);
CREATE TABLE [CardB1] ([Number] int);
CREATE TABLE [CardB2] ([Number] int);
CREATE TABLE [Constants] ([Number] int);
CREATE TABLE [Emp_A] ([Number] int);
CREATE TABLE [Emp_B] ([Number] int);
CREATE TABLE [Emp_C] ([Number] int);
CREATE TABLE [Employee] ([Number] int);
CREATE TABLE [FrmAN2] ([Number] int);
CREATE TABLE [Phones] ([Number] int);
CREATE TABLE [Stock_A] ([Number] int);
CREATE TABLE [Stock_C] ([Number] int);
CREATE TABLE [Stock_F] ([Number] int);
CREATE TABLE [Stock_G] ([Number] int);
CREATE TABLE [Stock_J] ([Number] int);
CREATE TABLE [Stock_L] ([Number] int);
CREATE TABLE [Stock_M] ([Number] int);
CREATE TABLE [Temp] ([Number] int);
