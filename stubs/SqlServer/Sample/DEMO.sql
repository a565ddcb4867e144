-- DEMO: sample company database for the SQL Server stand-in (stubs/SqlServer).
-- Rows on the ERP's tables (Tabelas.sql), a few each: masters, stock, lots, serial numbers,
-- composed articles, and sales, purchase, order, quotation and stock documents.
-- Plain T-SQL, each statement ends with a semicolon at the end of a line. Dates are 'yyyy-MM-dd'.

-- Empresa
INSERT INTO Empresa VALUES ('DEMO', 'Empresa Demonstração, Lda', '500000000', 'Rua Principal, 1', 'Lisboa', '1000-001 Lisboa', 'EUR');

-- ParamApl
INSERT INTO ParamApl VALUES ('EUR', '1');

-- Moedas
INSERT INTO Moedas VALUES ('EUR', 'Euro');
INSERT INTO Moedas VALUES ('USD', 'Dólar americano');

-- Unid
INSERT INTO Unid VALUES ('UN', 'Unidade');
INSERT INTO Unid VALUES ('KG', 'Quilograma');
INSERT INTO Unid VALUES ('L', 'Litro');
INSERT INTO Unid VALUES ('CX', 'Caixa');

-- CCusto
INSERT INTO CCusto VALUES ('CC01', 'Administração');
INSERT INTO CCusto VALUES ('CC02', 'Produção');

-- RubrOrc
INSERT INTO RubrOrc VALUES ('R01', 'Material de escritório');
INSERT INTO RubrOrc VALUES ('R02', 'Manutenção');

-- Custeio
INSERT INTO Custeio VALUES ('CU01', 'Custeio geral');
INSERT INTO Custeio VALUES ('CU02', 'Custeio produção');

-- CodPost
INSERT INTO CodPost VALUES ('1000-100', 'Lisboa');
INSERT INTO CodPost VALUES ('4100-100', 'Porto');

-- RgIva
INSERT INTO RgIva VALUES ('1', 'Continente', 23, 13, 6, 0);
INSERT INTO RgIva VALUES ('2', 'Açores', 16, 9, 4, 0);
INSERT INTO RgIva VALUES ('3', 'Madeira', 22, 12, 5, 0);
INSERT INTO RgIva VALUES ('4', 'Isento', 0, 0, 0, 0);

-- Sectores
INSERT INTO Sectores VALUES ('S01', 'Geral');
INSERT INTO Sectores VALUES ('S02', 'Produção');

-- Armazens
INSERT INTO Armazens VALUES ('A1', 'Armazém Central');
INSERT INTO Armazens VALUES ('A2', 'Armazém Secundário');
INSERT INTO Armazens VALUES ('F002', 'Armazém Oficina Sublimação');

-- Grupos
INSERT INTO Grupos VALUES ('G01', 'Fixação');
INSERT INTO Grupos VALUES ('G02', 'Ferramentas e Tintas');
INSERT INTO Grupos VALUES ('G03', 'Brindes');

-- Familia
INSERT INTO Familia VALUES ('G01', 'F01', 'Parafusaria');
INSERT INTO Familia VALUES ('G02', 'F02', 'Tintas');
INSERT INTO Familia VALUES ('G02', 'F03', 'Ferramentas Eléctricas');
INSERT INTO Familia VALUES ('G03', 'F04', 'Canecas');

-- SubFamil
INSERT INTO SubFamil VALUES ('G01', 'F01', 'SF01', 'Métrica');
INSERT INTO SubFamil VALUES ('G02', 'F02', 'SF02', 'Aquosas');
INSERT INTO SubFamil VALUES ('G02', 'F03', 'SF03', 'Berbequins');
INSERT INTO SubFamil VALUES ('G03', 'F04', 'SF04', 'Cerâmica');

-- LinPrc
INSERT INTO LinPrc VALUES (1, 'Preço de venda 1');
INSERT INTO LinPrc VALUES (2, 'Preço de revenda');

-- TpDoc
INSERT INTO TpDoc VALUES ('FT', 'Fatura', 4, 2, 1, 2, 2, 1, 1);
INSERT INTO TpDoc VALUES ('NC', 'Nota de Crédito', 4, 2, 1, 1, 1, 2, 2);
INSERT INTO TpDoc VALUES ('GR', 'Guia de Remessa', 4, 2, 2, 2, 2, 1, 0);
INSERT INTO TpDoc VALUES ('ENC', 'Encomenda de Cliente', 2, 2, 0, 0, 0, 1, 0);
INSERT INTO TpDoc VALUES ('ORC', 'Orçamento a Cliente', 1, 2, 0, 0, 0, 1, 0);
INSERT INTO TpDoc VALUES ('DIN', 'Documento Interno', 0, 2, 0, 0, 0, 1, 0);
INSERT INTO TpDoc VALUES ('VFA', 'Fatura de Fornecedor', 4, 1, 1, 1, 1, 2, 0);
INSERT INTO TpDoc VALUES ('VNC', 'Nota de Crédito de Fornecedor', 4, 1, 1, 2, 2, 1, 0);
INSERT INTO TpDoc VALUES ('VGR', 'Guia de Fornecedor', 4, 1, 2, 1, 1, 2, 0);
INSERT INTO TpDoc VALUES ('ENF', 'Encomenda a Fornecedor', 2, 1, 0, 0, 0, 2, 0);
INSERT INTO TpDoc VALUES ('ORF', 'Pedido de Orçamento a Fornecedor', 1, 1, 0, 0, 0, 2, 0);
INSERT INTO TpDoc VALUES ('GTF', 'Guia de Transporte a Fornecedor', 4, 1, 2, 2, 0, 2, 0);
INSERT INTO TpDoc VALUES ('DGF', 'Devolução de Guia de Transporte', 4, 1, 2, 1, 0, 1, 0);
INSERT INTO TpDoc VALUES ('EST', 'Entrada de Stock', 4, 3, 5, 1, 1, 1, 0);
INSERT INTO TpDoc VALUES ('SST', 'Saída de Stock', 4, 3, 6, 2, 2, 2, 0);
INSERT INTO TpDoc VALUES ('TRF', 'Transferência de Armazém', 4, 3, 7, 3, 0, 1, 0);
INSERT INTO TpDoc VALUES ('INV', 'Inventário', 4, 3, 5, 1, 1, 1, 0);
INSERT INTO TpDoc VALUES ('CPR', 'Consumo de Produção', 4, 3, 6, 2, 2, 2, 0);
INSERT INTO TpDoc VALUES ('EPR', 'Entrada de Produção', 4, 3, 5, 1, 1, 1, 0);
INSERT INTO TpDoc VALUES ('SIC', 'Saldo Inicial de Cliente', 4, 2, 1, 0, 0, 1, 0);
INSERT INTO TpDoc VALUES ('SIF', 'Saldo Inicial de Fornecedor', 4, 1, 1, 0, 0, 2, 0);
INSERT INTO TpDoc VALUES ('REC', 'Recibo', 3, 2, 3, 0, 0, 2, 0);

-- NomSerie
INSERT INTO NomSerie VALUES ('FT', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('NC', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('GR', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('ENC', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('ORC', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('DIN', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('VFA', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('VNC', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('VGR', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('ENF', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('ORF', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('GTF', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('DGF', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('EST', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('SST', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('TRF', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('INV', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('CPR', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('EPR', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('SIC', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('SIF', 'A', 'Série A');
INSERT INTO NomSerie VALUES ('REC', 'A', 'Série A');

-- Clientes
INSERT INTO Clientes VALUES ('C001', 1, 'Cliente Exemplo, Lda', '501234567', 'Rua das Flores, 10', 'Lisboa', '1000-100 Lisboa', 'PT', 'Ana Silva', '210000001', '', 'geral@cliente-exemplo.pt', 'faturas@cliente-exemplo.pt', 'C001', '1', 'EUR', 1, 0);
INSERT INTO Clientes VALUES ('C002', 2, 'Comércio Norte, SA', '502345678', 'Avenida da Boavista, 200', 'Porto', '4100-100 Porto', 'PT', 'Rui Costa', '220000002', '', 'geral@comercionorte.pt', 'geral@comercionorte.pt', 'C002', '1', 'EUR', 2, 0);
INSERT INTO Clientes VALUES ('C003', 3, 'Cliente Inactivo, Lda', '503000003', 'Rua Velha, 3', 'Braga', '4700-100 Braga', 'PT', '', '', '', '', '', 'C003', '1', 'EUR', 0, -1);

-- Fornec
INSERT INTO Fornec VALUES ('F001', 1, 'Fornecedor Parafusos, SA', '503456789', 'Zona Industrial, Lote 4', 'Leiria', '2400-100 Leiria', 'PT', 'Carlos Reis', '244000001', '', 'vendas@parafusos.pt', 'vendas@parafusos.pt', 'F001', '1', 'EUR', 0);
INSERT INTO Fornec VALUES ('F002', 2, 'Oficina Sublimação, Lda', '504567890', 'Rua da Oficina, 8', 'Aveiro', '3800-100 Aveiro', 'PT', 'Marta Dias', '234000002', '', 'geral@sublimacao.pt', 'geral@sublimacao.pt', 'F002', '1', 'EUR', 0);
INSERT INTO Fornec VALUES ('F003', 3, 'Tools Import Inc', '', '5th Avenue, 100', 'New York', '10001', 'US', 'John Smith', '', '', 'sales@toolsimport.com', 'sales@toolsimport.com', 'F003', '4', 'USD', 0);
INSERT INTO Fornec VALUES ('F004', 4, 'Fornecedor Inactivo, Lda', '505000004', 'Rua Antiga, 4', 'Faro', '8000-100 Faro', 'PT', '', '', '', '', '', 'F004', '1', 'EUR', -1);

-- Moradas
INSERT INTO Moradas VALUES (2, 'C001', '01', '01', 'Rua do Armazém, 5', '', 'Loures', '2670-100 Loures', 'PT', 'Rui Sousa', '210000003', '', '', 'Entrega', '5600000000017');

-- Artigos
INSERT INTO Artigos VALUES ('A001', 1, 'Parafuso M6x20', 'PAR-M6', '', 'G01', 'F01', 'SF01', 'F001', 'UN', 0, 0, 0, 0, 0, 80, 24, 15, 50, 100, 300, 50, 0.01, 0.3, 0.3, 0, 'Zincado', 'A001', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A002', 2, 'Porca M6', 'POR-M6', '', 'G01', 'F01', 'SF01', 'F001', 'UN', 0, 0, 0, 0, 0, 175, 17.5, 0, 0, 50, 400, 100, 0.005, 0.1, 0.1, 0, 'Zincado', 'A001', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A003', 3, 'Tinta Branca 5L', 'TIN-B5', '', 'G02', 'F02', 'SF02', 'F001', 'L', 0, 0, -1, 0, 0, 28, 266, 0, 0, 10, 60, 10, 6, 9.5, 9.5, 0, 'Branco', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A004', 4, 'Berbequim 750W', 'BER-750', '', 'G02', 'F03', 'SF03', 'F001', 'UN', 0, 0, 0, -1, 0, 2, 120, 0, 0, 1, 5, 1, 2.1, 60, 60, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A005', 5, 'Kit Montagem M6', 'KIT-M6', '', 'G01', 'F01', 'SF01', 'F002', 'UN', 0, 0, 0, 0, -1, 8, 16, 0, 0, 0, 0, 1, 0.06, 2, 2, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A006', 6, 'Caneca Sublimado', 'CAN-SUB', '', 'G03', 'F04', 'SF04', 'F002', 'UN', 0, 0, 0, 0, -1, 4, 10, 0, 0, 0, 0, 1, 0.3, 2.5, 2.5, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A007', 7, 'Caneca Branca', 'CAN-BR', '', 'G03', 'F04', 'SF04', 'F001', 'UN', 0, 0, 0, 0, 0, 40, 40, 0, 0, 20, 100, 24, 0.3, 1, 1, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('D001', 8, 'Serviços Diversos', 'DIV', '', 'G01', 'F01', 'SF01', '', 'UN', -1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A008', 9, 'Parafuso M5x20 (descontinuado)', 'PAR-M5', '', 'G01', 'F01', 'SF01', 'F001', 'UN', 0, -1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0.25, 0.25, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');

-- ArtArm
INSERT INTO ArtArm VALUES ('A001', 'A1', 60, 18, 15, 50, 80, 80, 200, 'P1-01', 0.3, 0.3, 0.3, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A001', 'A2', 20, 6, 0, 0, 10, 10, 50, 'B-02', 0.3, 0.3, 0.3, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A002', 'A1', 150, 15, 0, 0, 40, 40, 300, 'P1-02', 0.1, 0.1, 0.1, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A002', 'A2', 25, 2.5, 0, 0, 10, 10, 100, 'B-03', 0.1, 0.1, 0.1, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A003', 'A1', 18, 171, 0, 0, 5, 5, 40, 'P2-01', 9.5, 9.5, 9.5, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A003', 'A2', 10, 95, 0, 0, 5, 5, 20, 'B-04', 9.5, 9.5, 9.5, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A004', 'A1', 2, 120, 0, 0, 1, 1, 5, 'P3-01', 60, 60, 60, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A005', 'A1', 5, 10, 0, 0, 0, 0, 20, 'P4-01', 2, 2, 2, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A005', 'F002', 3, 6, 0, 0, 0, 0, 0, '', 2, 2, 2, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A006', 'A1', 4, 10, 0, 0, 0, 0, 20, 'P4-02', 2.5, 2.5, 2.5, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');
INSERT INTO ArtArm VALUES ('A007', 'A1', 40, 40, 0, 0, 20, 20, 100, 'P4-03', 1, 1, 1, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15');

-- ArtLot
INSERT INTO ArtLot VALUES ('A003', 'A1', 'L2026-01', 'FL-7781', 20, 2, 0, 'F001', '2026-09-15', '2026-11-12', '2028-09-30');
INSERT INTO ArtLot VALUES ('A003', 'A2', 'L2026-02', 'FL-7790', 10, 0, 0, 'F001', '2026-10-20', '2026-10-20', '2028-10-31');

-- LoteMovs
INSERT INTO LoteMovs VALUES ('FT', 'A', 2, 2026, 1, 'A003', 'A1', 'L2026-01', 'FL-7781', 2);
INSERT INTO LoteMovs VALUES ('VFA', 'A', 1, 2026, 3, 'A003', 'A1', 'L2026-01', 'FL-7781', 20);
INSERT INTO LoteMovs VALUES ('VFA', 'A', 2, 2026, 1, 'A003', 'A2', 'L2026-02', 'FL-7790', 10);

-- NSerExis
INSERT INTO NSerExis VALUES ('A004', 'A1', 'SN0001');
INSERT INTO NSerExis VALUES ('A004', 'A1', 'SN0002');

-- CBarras
INSERT INTO CBarras VALUES ('5601234000011', 'A001', -1, 1, 0, 'UN', 3);
INSERT INTO CBarras VALUES ('5601234000028', 'A002', -1, 1, 0, 'UN', 3);
INSERT INTO CBarras VALUES ('5601234000035', 'A003', -1, 1, 0, 'L', 3);

-- ClArt
INSERT INTO ClArt VALUES ('A001', '-1', '', '', '', 'ANT-0001', '', '', '', '', '');
INSERT INTO ClArt VALUES ('A002', '0', '', '', '', 'ANT-0002', '', '', '', '', '');
INSERT INTO ClArt VALUES ('A003', '', '', '', '', '', '', '', '', '', '');

-- AjudaCmp
INSERT INTO AjudaCmp VALUES ('A001', 'F001', 'FP-M6-20', '2026-09-15', 0.3, 0.3, '10+5', 100, 'VFA A/1', 'EUR', '2026-01-01', 0.3, '', '', '', '', '', '', 5, 'Parafuso M6 20mm', '5601234000011');
INSERT INTO AjudaCmp VALUES ('A002', 'F001', 'FP-P-M6', '2026-09-15', 0.1, 0.1, '', 200, 'VFA A/1', 'EUR', '2026-01-01', 0.1, '', '', '', '', '', '', 5, 'Porca M6', '5601234000028');
INSERT INTO AjudaCmp VALUES ('A003', 'F001', 'FT-B5', '2026-10-20', 9.5, 9.5, '5', 10, 'VFA A/2', 'EUR', '2026-01-01', 9.5, '', '', '', '', '', '', 10, 'Tinta branca 5 litros', '5601234000035');

-- AjudaVnd
INSERT INTO AjudaVnd VALUES ('A002', 'C001', 'CLI-PM6', '', 'Porca M6 (cliente)', 0, 1, 0, 1, 0, 'UN');

-- Precos
INSERT INTO Precos VALUES ('A001', 'EUR', 1, '2026-01-01', 0.5, 0.615, 0, 0, 0, 0, 0, '2026-01-01', 0, 0, 0, 'EUR', 1, 0);
INSERT INTO Precos VALUES ('A002', 'EUR', 1, '2026-01-01', 0.2, 0.246, 0, 0, 0, 0, 0, '2026-01-01', 0, 0, 0, 'EUR', 1, 0);
INSERT INTO Precos VALUES ('A003', 'EUR', 1, '2026-01-01', 15, 18.45, 0, 0, 0, 0, 0, '2026-01-01', 0, 0, 0, 'EUR', 1, 0);
INSERT INTO Precos VALUES ('A004', 'EUR', 1, '2026-01-01', 89.9, 110.577, 0, 0, 0, 0, 0, '2026-01-01', 0, 0, 0, 'EUR', 1, 0);

-- ArtIdiom
INSERT INTO ArtIdiom VALUES ('A002', 'EN', 'M6 nut');

-- ArtOpera
INSERT INTO ArtOpera VALUES ('A005', 'MONT', 1, 10, 'M', 0);
INSERT INTO ArtOpera VALUES ('A006', 'SUBL', 1, 5, 'M', 0);

-- OperaFac
INSERT INTO OperaFac VALUES ('A005', 'MONT', 'A001', 4, 'U', 1.2, 1);
INSERT INTO OperaFac VALUES ('A005', 'MONT', 'A002', 4, 'U', 0.4, 2);
INSERT INTO OperaFac VALUES ('A006', 'SUBL', 'A007', 1, 'U', 1, 1);

-- CDOC_DocStoreContainers
INSERT INTO CDOC_DocStoreContainers VALUES ('8F1C0A52-0000-4000-8000-000000000001', 'Artigos');

-- CDOC_DocStoreItems
INSERT INTO CDOC_DocStoreItems VALUES ('8F1C0A52-0000-4000-8000-000000000101', '8F1C0A52-0000-4000-8000-000000000001', 'A002', 'Porca M6 - ficha técnica');

-- CDOC_DocStoreItemsLog
INSERT INTO CDOC_DocStoreItemsLog VALUES ('8F1C0A52-0000-4000-8000-000000000101', '8F1C0A52-0000-4000-8000-000000000001', 'A002', 'Porca M6 - ficha técnica');

-- DocGcCab
INSERT INTO DocGcCab VALUES ('FT', 'A', 1, 2026, '2026-10-05', 2, 'C001', 'S01', 'EUR', 'F 1001', '', '', 0, 1, 4, 1, 2, 2, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('FT', 'A', 2, 2026, '2026-11-12', 2, 'C002', 'S01', 'EUR', 'F 1002', '', '', 0, 1, 4, 1, 2, 2, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('FT', 'A', 3, 2026, '2026-11-30', 2, 'C001', 'S01', 'EUR', 'F 1003', '', '', 0, -1, 4, 1, 2, 2, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('FT', 'A', 1, 2025, '2025-06-10', 2, 'C001', 'S01', 'EUR', 'F 901', '', '', 0, 1, 4, 1, 2, 2, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('NC', 'A', 1, 2026, '2026-11-20', 2, 'C001', 'S01', 'EUR', 'N 1001', '', '', 0, 1, 4, 1, 1, 1, 2, 0, 0);
INSERT INTO DocGcCab VALUES ('ENC', 'A', 1, 2026, '2026-12-01', 2, 'C001', 'S01', 'EUR', '', '', '', 0, 1, 2, 0, 0, 0, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('DIN', 'A', 1, 2026, '2026-11-25', 2, 'C002', 'S01', 'EUR', '', '', '', 0, 1, 0, 0, 0, 0, 1, 0, 0);
INSERT INTO DocGcCab VALUES ('VFA', 'A', 1, 2026, '2026-09-15', 1, 'F001', 'S01', 'EUR', '', 'FF 2026/155', '', 0, 1, 4, 1, 1, 1, 2, 0, 0);
INSERT INTO DocGcCab VALUES ('VFA', 'A', 2, 2026, '2026-10-20', 1, 'F001', 'S01', 'EUR', '', 'FF 2026/201', '', 0, 1, 4, 1, 1, 1, 2, 0, 0);
INSERT INTO DocGcCab VALUES ('ORF', 'A', 1, 2026, '2026-12-02', 1, 'F001', 'S01', 'EUR', '', '', '', 0, 1, 1, 0, 0, 0, 2, 0, 0);
INSERT INTO DocGcCab VALUES ('ENF', 'A', 1, 2026, '2026-12-05', 1, 'F001', 'S01', 'EUR', '', '', '', 0, 1, 2, 0, 0, 0, 2, 0, 0);
INSERT INTO DocGcCab VALUES ('GTF', 'A', 1, 2026, '2026-12-10', 1, 'F002', 'S01', 'EUR', '', '', '', 0, 1, 4, 2, 2, 0, 2, 0, 0);
INSERT INTO DocGcCab VALUES ('DGF', 'A', 1, 2026, '2026-12-12', 1, 'F002', 'S01', 'EUR', '', '', '', 0, 1, 4, 2, 1, 0, 1, 0, 0);

-- DocGcLin
INSERT INTO DocGcLin VALUES ('FT', 'A', 1, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 10, 10, 0.5, 0, '', 23, 5, '', '2026-10-05', -1, 0, '', 0, '', 0, 0, 5, 5, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 1, 2026, 2, 1, 'A002', 'Porca M6', 'A1', 'UN', 1, 20, 20, 0.2, 0, '', 23, 4, '', '2026-10-05', -1, 0, '', 0, '', 0, 0, 4, 4, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 2, 2026, 1, 1, 'A003', 'Tinta Branca 5L', 'A1', 'L', 1, 2, 2, 15, 0, '', 23, 30, '', '2026-11-12', -1, 0, '', 0, '', 0, 0, 30, 30, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 2, 2026, 2, 1, 'A004', 'Berbequim 750W', 'A1', 'UN', 1, 1, 1, 89.9, 0, '', 23, 89.9, '', '2026-11-12', -1, 0, '', 0, '', 0, 0, 89.9, 89.9, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 3, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 5, 5, 0.5, 0, '', 23, 2.5, '', '2026-11-30', 0, -1, '', 0, '', 0, 0, 2.5, 2.5, '');
INSERT INTO DocGcLin VALUES ('FT', 'A', 1, 2025, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 30, 30, 0.5, 0, '', 23, 15, '', '2025-06-10', -1, 0, '', 0, '', 0, 0, 15, 15, '');
INSERT INTO DocGcLin VALUES ('NC', 'A', 1, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 2, 2, 0.5, 0, '', 23, 1, '', '2026-11-20', -1, 0, '', 0, '', 0, 0, 1, 1, '');
INSERT INTO DocGcLin VALUES ('ENC', 'A', 1, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 15, 15, 0.5, 0, '', 23, 7.5, '', '2026-12-01', 0, 0, '', 0, '', 0, 0, 7.5, 7.5, '');
INSERT INTO DocGcLin VALUES ('DIN', 'A', 1, 2026, 1, 1, 'A007', 'Caneca Branca', 'A1', 'UN', 1, 5, 5, 1.5, 0, '', 23, 7.5, '', '2026-11-25', 0, 0, '', 0, '', 0, 0, 7.5, 7.5, '');
INSERT INTO DocGcLin VALUES ('VFA', 'A', 1, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 100, 100, 0.3, 0, '', 23, 30, '', '2026-09-15', -1, 0, '', 0, '', 0, 0, 30, 30, '');
INSERT INTO DocGcLin VALUES ('VFA', 'A', 1, 2026, 2, 1, 'A002', 'Porca M6', 'A1', 'UN', 1, 200, 200, 0.1, 0, '', 23, 20, '', '2026-09-15', -1, 0, '', 0, '', 0, 0, 20, 20, '');
INSERT INTO DocGcLin VALUES ('VFA', 'A', 1, 2026, 3, 1, 'A003', 'Tinta Branca 5L', 'A1', 'L', 1, 20, 20, 9.5, 0, '', 23, 190, '', '2026-09-15', -1, 0, '', 0, '', 0, 0, 190, 190, '');
INSERT INTO DocGcLin VALUES ('VFA', 'A', 2, 2026, 1, 1, 'A003', 'Tinta Branca 5L', 'A2', 'L', 1, 10, 10, 9.5, 0, '', 23, 95, '', '2026-10-20', -1, 0, '', 0, '', 0, 0, 95, 95, '');
INSERT INTO DocGcLin VALUES ('VFA', 'A', 2, 2026, 2, 1, 'A004', 'Berbequim 750W', 'A1', 'UN', 1, 2, 2, 60, 0, '', 23, 120, '', '2026-10-20', -1, 0, '', 0, '', 0, 0, 120, 120, '');
INSERT INTO DocGcLin VALUES ('ORF', 'A', 1, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 50, 50, 0.3, 0, '', 23, 15, '', '2026-12-02', 0, 0, '', 0, '', 0, 0, 15, 15, '');
INSERT INTO DocGcLin VALUES ('ENF', 'A', 1, 2026, 1, 1, 'A001', 'Parafuso M6x20', 'A1', 'UN', 1, 50, 50, 0.3, 0, '', 23, 15, '', '2026-12-20', 0, 0, 'ORF', 2026, 'A', 1, 1, 15, 15, '');
INSERT INTO DocGcLin VALUES ('GTF', 'A', 1, 2026, 1, 1, 'A005', 'Kit Montagem M6', 'A1', 'UN', 1, 2, 2, 2, 0, '', 23, 4, '', '2026-12-10', 0, 0, '', 0, '', 0, 0, 4, 4, '');
INSERT INTO DocGcLin VALUES ('GTF', 'A', 1, 2026, 2, 4, '', 'Montagem e sublimação conforme pedido', '', '', 1, 0, 0, 0, 0, '', 0, 0, '', '2026-12-10', 0, 0, '', 0, '', 0, 0, 0, 0, '');
INSERT INTO DocGcLin VALUES ('GTF', 'A', 1, 2026, 3, 1, 'A006', 'Caneca Sublimado', 'A1', 'UN', 1, 3, 3, 2.5, 0, '', 23, 7.5, '', '2026-12-10', 0, 0, '', 0, '', 0, 0, 7.5, 7.5, '');
INSERT INTO DocGcLin VALUES ('DGF', 'A', 1, 2026, 1, 1, 'A005', 'Kit Montagem M6', 'F002', 'UN', 1, 1, 1, 2, 0, '', 23, 2, '', '2026-12-12', 0, 0, '', 0, '', 0, 0, 2, 2, '');

-- CLDOCGC
INSERT INTO CLDOCGC VALUES ('FT', 'A', 1, 2026, 'Obra 12', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '');

-- Pendente
INSERT INTO Pendente VALUES ('FT', 'A', 1, 2026, 2, 'C001', '2026-10-05', '2026-11-04', '', 'EUR', 11.07, 11.07);
INSERT INTO Pendente VALUES ('FT', 'A', 2, 2026, 2, 'C002', '2026-11-12', '2026-12-12', '', 'EUR', 147.48, 147.48);
INSERT INTO Pendente VALUES ('NC', 'A', 1, 2026, 2, 'C001', '2026-11-20', '2026-11-20', '', 'EUR', -1.23, -1.23);
INSERT INTO Pendente VALUES ('VFA', 'A', 1, 2026, 1, 'F001', '2026-09-15', '2026-10-15', 'FF 2026/155', 'EUR', 295.2, 295.2);
INSERT INTO Pendente VALUES ('VFA', 'A', 2, 2026, 1, 'F001', '2026-10-20', '2026-11-19', 'FF 2026/201', 'EUR', 264.45, 264.45);

-- DocCcCab
INSERT INTO DocCcCab VALUES ('REC', 'A', 1, 2026, '2026-01-30', 2, 'C001', 'S01', 'EUR', 'TRF', 'BCP', '0001', 'PT50000000000000000000001', 18.45, 0, 1);

-- DocCcLin
INSERT INTO DocCcLin VALUES ('REC', 'A', 1, 2026, 1, 'FT', 'A', 1, 2025, 18.45, 0);

-- MovCTB
INSERT INTO MovCTB VALUES ('VFA', 'A', 1, 2026, 1, '2211F001', -295.2, '', '', '');
INSERT INTO MovCTB VALUES ('VFA', 'A', 1, 2026, 2, '3121', 240, '', '', '');
INSERT INTO MovCTB VALUES ('VFA', 'A', 1, 2026, 3, '243211', 55.2, '', '', '');

-- IMPRESSA
INSERT INTO IMPRESSA VALUES (1, 'ADMIN', 'FT', 2026, 'A', 1, 1, '');

-- U_ISI_VNDLIN
INSERT INTO U_ISI_VNDLIN VALUES ('FT', 'A', 1, 2026, 1, '9010');


-- velvovoPicking5_DocCab
INSERT INTO velvovoPicking5_DocCab VALUES ('PIC0001', 0, 0, 0, 0, 0, '');

-- velvovoPicking5_DocLin
INSERT INTO velvovoPicking5_DocLin VALUES ('PIC0001', 'A001', 'A1', 5);

-- velvovoPicking5_DocLotesSerie
INSERT INTO velvovoPicking5_DocLotesSerie VALUES ('PIC0001', 'A003', 'L2026-01', '', 1);

-- U_VELVOVO_CONDVNDCLI
INSERT INTO U_VELVOVO_CONDVNDCLI VALUES ('C001', 'CV01');

-- U_VELVOVO_CONDVND
INSERT INTO U_VELVOVO_CONDVND VALUES ('CV01', 'Desconto de 5%', 5);
