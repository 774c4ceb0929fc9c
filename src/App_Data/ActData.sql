-- The tables the site reads, in SQL Server style that SQLite also runs.
CREATE TABLE [SysMenu] ([PK_MnuNo] NVARCHAR(20) PRIMARY KEY, [mnuName] NVARCHAR(50), [mnuMode] NVARCHAR(200));
CREATE TABLE [SeaRuleData] ([srdRuleNo] INT, [srdFieldName] NVARCHAR(20), [srdFieldValue] NVARCHAR(500), [srdSelectValue] NVARCHAR(500), [srdShowFlag] NVARCHAR(1), [srdReadFlag] NVARCHAR(1));
CREATE TABLE [SearchField] ([seaSortNo] INT, [seaFieldName] NVARCHAR(50), [seaSelectFlag] NVARCHAR(1), [seaGroupFlag] NVARCHAR(1), [seaOrderFlag] NVARCHAR(1));
CREATE TABLE [BgtDep] ([bgtDepCode] NVARCHAR(10) PRIMARY KEY, [bgtDepName] NVARCHAR(50));
CREATE TABLE [ActPayDetail] ([acmYear] SMALLINT, [傳票號碼] NVARCHAR(10), [預算單位] NVARCHAR(10), [會計科目] NVARCHAR(50), [摘要] NVARCHAR(100), [金額] INT);
-- The searchable columns of ActPayDetail and whether each may be shown, grouped and ordered on.
INSERT INTO [SearchField] VALUES (1, '傳票號碼', '1', '0', '1'), (2, '預算單位', '1', '1', '1'), (3, '會計科目', '1', '1', '1'), (4, '摘要', '1', '0', '0'), (5, '金額', '1', '0', '1');
