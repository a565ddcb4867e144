-- DEMOHIST: history database for 001_AjudaCompra ([Diversos] BDHistorico = DEMOHIST).
-- Rows on the ERP's tables (Tabelas.sql): 001 reads [DEMOHIST].dbo.DocGcCab and .DocGcLin only
-- (types, clients and suppliers come from the company database). 'ANT-0001' is A001's old code
-- (DEMO ClArt.CL05), for edition D.
-- Plain T-SQL, each statement ends with a semicolon at the end of a line.

-- DocGcCab
INSERT INTO DocGcCab VALUES ('FT', 'A', 5, 2025, '2025-12-20', 2, 'C001', 'S01', 'EUR', 'F 905', '', '', 0, 1, 4, 1, 2, 2, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('FT', 'A', 9, 2024, '2024-11-15', 2, 'C002', 'S01', 'EUR', 'F 809', '', '', 0, 1, 4, 1, 2, 2, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('VFA', 'A', 3, 2025, '2025-12-22', 1, 'F001', 'S01', 'EUR', '', 'FF 2025/310', '', 0, 1, 4, 1, 1, 1, 2, 0, 0);

-- DocGcLin
INSERT INTO DocGcLin VALUES ('FT', 'A', 5, 2025, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 40, 40, 0.48, 0, '', 23, 19.2, '', '2025-12-20', -1, 0, '', 0, '', 0, 0, 19.2, 19.2, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 5, 2025, 2, 1, 'ANT-0001', 'Parafuso M6x20 (código antigo)', 'A1', 'UN', 1, 12, 12, 0.45, 0, '', 23, 5.4, '', '2025-12-20', -1, 0, '', 0, '', 0, 0, 5.4, 5.4, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 9, 2024, 1, 1, 'A002', 'Porca M6', 'A1', 'UN', 1, 25, 25, 0.19, 0, '', 23, 4.75, '', '2024-11-15', -1, 0, '', 0, '', 0, 0, 4.75, 4.75, '');
INSERT INTO DocGcLin VALUES ('VFA', 'A', 3, 2025, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 150, 150, 0.28, 0, '', 23, 42, '', '2025-12-22', -1, 0, '', 0, '', 0, 0, 42, 42, '');
