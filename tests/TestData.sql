-- The tests' data: menus, a search rule, departments and payment details of years 99 and 115.
INSERT INTO [SysMenu] VALUES ('10', '依規則查詢', 'mod=1&ruleno=1&RptName=PayRule'), ('20', '自由查詢', 'mod=2&RptName=PayList');
INSERT INTO [SeaRuleData] VALUES
 (1, '[顯示欄位]', '傳票號碼,預算單位,金額', '預算單位,金額', '1', '0'),
 (1, '[群組欄位]', '預算單位,會計科目', '預算單位', '1', '1'),
 (1, '[排序欄位]', '預算單位', '預算單位', '0', '0');
INSERT INTO [BgtDep] VALUES ('A01', '總務處'), ('B02', '教務處'), ('C03', '學務處'), ('D04', '會計室');
INSERT INTO [ActPayDetail] VALUES
 (99, 'P99001', 'A01', '文具', '舊年度', 111),
 (99, 'P99002', 'B02', '書籍', '舊年度', 222),
 (115, 'P115001', 'A01', '文具', '影印紙', 100),
 (115, 'P115002', 'A01', '郵電', '郵資', 50),
 (115, 'P115003', 'B02', '書籍', '教科書', 300),
 (115, 'P115004', 'C03', '文具', '獎狀', 20);
