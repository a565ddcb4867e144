-- DEMONOVA: the 'new' company database for 006_DocumentosIniciais (section [SQLBDNOVA]).
-- Rows on the ERP's tables (Tabelas.sql), masters only (company, types, series, sectors, warehouses,
-- articles with no stock, clients, suppliers), no documents, stock, lots or pending items.
-- Plain T-SQL, each statement ends with a semicolon at the end of a line.

-- Empresa
INSERT INTO Empresa VALUES ('NOVA', 'Empresa Demonstração, Lda (nova base)', '500000000', 'Rua Principal, 1', 'Lisboa', '1000-001 Lisboa', 'EUR');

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
INSERT INTO Artigos VALUES ('A001', 1, 'Parafuso M6x20', 'PAR-M6', '', 'G01', 'F01', 'SF01', 'F001', 'UN', 0, 0, 0, 0, 0, 0, 0, 0, 0, 100, 300, 50, 0.01, 0.3, 0.3, 0, 'Zincado', 'A001', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A002', 2, 'Porca M6', 'POR-M6', '', 'G01', 'F01', 'SF01', 'F001', 'UN', 0, 0, 0, 0, 0, 0, 0, 0, 0, 50, 400, 100, 0.005, 0.1, 0.1, 0, 'Zincado', 'A001', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A003', 3, 'Tinta Branca 5L', 'TIN-B5', '', 'G02', 'F02', 'SF02', 'F001', 'L', 0, 0, -1, 0, 0, 0, 0, 0, 0, 10, 60, 10, 6, 9.5, 9.5, 0, 'Branco', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A004', 4, 'Berbequim 750W', 'BER-750', '', 'G02', 'F03', 'SF03', 'F001', 'UN', 0, 0, 0, -1, 0, 0, 0, 0, 0, 1, 5, 1, 2.1, 60, 60, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A005', 5, 'Kit Montagem M6', 'KIT-M6', '', 'G01', 'F01', 'SF01', 'F002', 'UN', 0, 0, 0, 0, -1, 0, 0, 0, 0, 0, 0, 1, 0.06, 2, 2, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A006', 6, 'Caneca Sublimado', 'CAN-SUB', '', 'G03', 'F04', 'SF04', 'F002', 'UN', 0, 0, 0, 0, -1, 0, 0, 0, 0, 0, 0, 1, 0.3, 2.5, 2.5, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A007', 7, 'Caneca Branca', 'CAN-BR', '', 'G03', 'F04', 'SF04', 'F001', 'UN', 0, 0, 0, 0, 0, 0, 0, 0, 0, 20, 100, 24, 0.3, 1, 1, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('D001', 8, 'Serviços Diversos', 'DIV', '', 'G01', 'F01', 'SF01', '', 'UN', -1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');
INSERT INTO Artigos VALUES ('A008', 9, 'Parafuso M5x20 (descontinuado)', 'PAR-M5', '', 'G01', 'F01', 'SF01', 'F001', 'UN', 0, -1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0.25, 0.25, 0, '', '', '', '', '2026-09-15', '2026-11-20', '2026-09-15', '2026-01-01', '2026-01-01');

-- CBarras
INSERT INTO CBarras VALUES ('5601234000011', 'A001', -1, 1, 0, 'UN', 3);
INSERT INTO CBarras VALUES ('5601234000028', 'A002', -1, 1, 0, 'UN', 3);
INSERT INTO CBarras VALUES ('5601234000035', 'A003', -1, 1, 0, 'L', 3);

-- ClArt
INSERT INTO ClArt VALUES ('A001', '-1', '', '', '', 'ANT-0001', '', '', '', '', '');
INSERT INTO ClArt VALUES ('A002', '0', '', '', '', 'ANT-0002', '', '', '', '', '');
INSERT INTO ClArt VALUES ('A003', '', '', '', '', '', '', '', '', '', '');
