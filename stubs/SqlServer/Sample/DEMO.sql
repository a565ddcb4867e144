-- DEMO: sample company database for the SQL Server stand-in (stubs/SqlServer).
-- The ERP's own tables that the suite reads or writes, with just the columns the suite uses,
-- and a few rows each: masters, stock, lots, serial numbers, composed articles, and sales,
-- purchase, order, quotation and stock documents. The suite's own isi_*/velvovo_* tables are
-- created by the programs, the few read here but created by no program are included.
-- Plain T-SQL, each statement ends with a semicolon at the end of a line. Dates are 'yyyy-MM-dd'.

CREATE TABLE Empresa (Sigla NVARCHAR(10), Nome NVARCHAR(80), NContrib NVARCHAR(20), Morada NVARCHAR(50),
  Local NVARCHAR(35), CdPostal NVARCHAR(20), Moeda NVARCHAR(5), CONSTRAINT PK_Empresa PRIMARY KEY (Sigla));
CREATE TABLE ParamApl (MoedaNacional NVARCHAR(5), RegIvaNacional NVARCHAR(5));
CREATE TABLE Moedas (Codigo NVARCHAR(5), Descr NVARCHAR(30), CONSTRAINT PK_Moedas PRIMARY KEY (Codigo));
CREATE TABLE Unid (Cod NVARCHAR(5), Descr NVARCHAR(30), CONSTRAINT PK_Unid PRIMARY KEY (Cod));
CREATE TABLE CCusto (Cod NVARCHAR(10), Descr NVARCHAR(50), CONSTRAINT PK_CCusto PRIMARY KEY (Cod));
CREATE TABLE RubrOrc (Cod NVARCHAR(10), Descr NVARCHAR(50), CONSTRAINT PK_RubrOrc PRIMARY KEY (Cod));
CREATE TABLE Custeio (Custeio NVARCHAR(10), Descr NVARCHAR(50), CONSTRAINT PK_Custeio PRIMARY KEY (Custeio));
CREATE TABLE CodPost (Cod NVARCHAR(20), Descr NVARCHAR(50), CONSTRAINT PK_CodPost PRIMARY KEY (Cod));
CREATE TABLE RgIva (Codigo NVARCHAR(5), Descr NVARCHAR(50), Tx1 FLOAT, Tx2 FLOAT, Tx3 FLOAT, Tx4 FLOAT,
  CONSTRAINT PK_RgIva PRIMARY KEY (Codigo));
CREATE TABLE Sectores (Codigo NVARCHAR(10), Descr NVARCHAR(50), CONSTRAINT PK_Sectores PRIMARY KEY (Codigo));
CREATE TABLE Armazens (Codigo NVARCHAR(10), Nome NVARCHAR(50), CONSTRAINT PK_Armazens PRIMARY KEY (Codigo));
CREATE TABLE Grupos (Cod NVARCHAR(6), Descr NVARCHAR(50), CONSTRAINT PK_Grupos PRIMARY KEY (Cod));
CREATE TABLE Familia (Grupo NVARCHAR(6), Cod NVARCHAR(6), Descr NVARCHAR(50),
  CONSTRAINT PK_Familia PRIMARY KEY (Grupo, Cod));
CREATE TABLE SubFamil (Grupo NVARCHAR(6), Familia NVARCHAR(6), Cod NVARCHAR(6), Descr NVARCHAR(50),
  CONSTRAINT PK_SubFamil PRIMARY KEY (Grupo, Familia, Cod));
CREATE TABLE LinPrc (Linha SMALLINT, Descr NVARCHAR(50), CONSTRAINT PK_LinPrc PRIMARY KEY (Linha));
CREATE TABLE TpDoc (Codigo NVARCHAR(5), Descr NVARCHAR(50), AreaG SMALLINT, Entidade SMALLINT,
  NatConta SMALLINT, TpOper SMALLINT, TpFStc SMALLINT, SinalCt SMALLINT, TpdSaft SMALLINT,
  CONSTRAINT PK_TpDoc PRIMARY KEY (Codigo));
CREATE TABLE NomSerie (TipoDoc NVARCHAR(5), Serie NVARCHAR(10), Descr NVARCHAR(50),
  CONSTRAINT PK_NomSerie PRIMARY KEY (TipoDoc, Serie));
CREATE TABLE Clientes (Codigo NVARCHAR(15), Numero INT, Nome NVARCHAR(80), NContrib NVARCHAR(20),
  Morada NVARCHAR(50), Local NVARCHAR(35), CdPostal NVARCHAR(20), Pais NVARCHAR(5), Contacto NVARCHAR(25),
  Telef NVARCHAR(15), Telex NVARCHAR(15), Email NVARCHAR(100), Email_Envio_Documentos NVARCHAR(100),
  SufCt NVARCHAR(15), RegIva NVARCHAR(5), Moeda NVARCHAR(5), TpCred SMALLINT, Inactivo SMALLINT,
  CONSTRAINT PK_Clientes PRIMARY KEY (Codigo));
CREATE TABLE Fornec (Codigo NVARCHAR(15), Numero INT, Nome NVARCHAR(80), NContrib NVARCHAR(20),
  Morada NVARCHAR(50), Local NVARCHAR(35), CdPostal NVARCHAR(20), Pais NVARCHAR(5), Contacto NVARCHAR(25),
  Telef NVARCHAR(15), Telex NVARCHAR(15), Email NVARCHAR(100), Email_Envio_Documentos NVARCHAR(100),
  SufCt NVARCHAR(15), RegIva NVARCHAR(5), Moeda NVARCHAR(5), Inactivo SMALLINT,
  CONSTRAINT PK_Fornec PRIMARY KEY (Codigo));
CREATE TABLE Moradas (TpTerc SMALLINT, Terceiro NVARCHAR(15), CdMorada NVARCHAR(5), TpMorada NVARCHAR(5),
  Morada NVARCHAR(50), Morada2 NVARCHAR(50), Local NVARCHAR(35), CdPostal NVARCHAR(20), [País] NVARCHAR(5),
  Contacto NVARCHAR(25), Telef NVARCHAR(15), Telex NVARCHAR(15), Fax NVARCHAR(15), Descr NVARCHAR(50),
  CodEan NVARCHAR(20), CONSTRAINT PK_Moradas PRIMARY KEY (TpTerc, Terceiro, CdMorada));
CREATE TABLE Artigos (Codigo NVARCHAR(30), Numero INT, Nome NVARCHAR(80), Abrev NVARCHAR(30),
  Observ NVARCHAR(200), Grupo NVARCHAR(6), Familia NVARCHAR(6), SubFamil NVARCHAR(6), Fornec NVARCHAR(15),
  UnBase NVARCHAR(5), ArtOuDes SMALLINT, Inactivo SMALLINT, Controlo_Lotes SMALLINT,
  Controlo_NumSerie SMALLINT, TComposi SMALLINT, StDisp FLOAT, VlrExist FLOAT, TotEncCl FLOAT,
  TotEncFo FLOAT, StMin FLOAT, StMax FLOAT, QtMinCom FLOAT, PesoLiq FLOAT, UltPrCom FLOAT, UltPMP FLOAT,
  Percentagem_Retencao FLOAT, MedVert NVARCHAR(20), CodRef NVARCHAR(30), ArtAssoc NVARCHAR(30),
  ArtSubst NVARCHAR(30), DtUltCp DATETIME, DtSaid DATETIME, DtEntr DATETIME, DtExMin DATETIME,
  DataRecons_PCM DATETIME, CONSTRAINT PK_Artigos PRIMARY KEY (Codigo));
CREATE TABLE ArtArm (Artigo NVARCHAR(30), Armazem NVARCHAR(10), Existenc FLOAT, VlrExist FLOAT,
  ArmEncCl FLOAT, ArmEncFo FLOAT, StcMinAr FLOAT, StcRepAr FLOAT, StcMaxAr FLOAT, Local NVARCHAR(20),
  UltPCM FLOAT, UltPrCli FLOAT, UltPrCBr FLOAT, CustosAD FLOAT, ExistenciaZerar FLOAT, VlrExistZerar FLOAT,
  DtUltCp DATETIME, DtSaid DATETIME, DtEntr DATETIME, CONSTRAINT PK_ArtArm PRIMARY KEY (Artigo, Armazem));
CREATE TABLE ArtLot (Artigo NVARCHAR(30), Armazem NVARCHAR(10), CodLote NVARCHAR(30), VossLote NVARCHAR(30),
  QtdInici FLOAT, QtdSid FLOAT, Esgotado SMALLINT, Forneced NVARCHAR(15), DtaEntra DATETIME,
  DtaUltS DATETIME, DtaValPr DATETIME, CONSTRAINT PK_ArtLot PRIMARY KEY (Artigo, Armazem, CodLote, VossLote));
CREATE TABLE LoteMovs (TpDocum NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT, NumLinha SMALLINT,
  Artigo NVARCHAR(30), Armazem NVARCHAR(10), CodLot NVARCHAR(30), VossLote NVARCHAR(30), Quant FLOAT,
  CONSTRAINT PK_LoteMovs PRIMARY KEY (TpDocum, Serie, NNumDoc, Ano, NumLinha, CodLot));
CREATE TABLE NSerExis (Artigo NVARCHAR(30), Armazem NVARCHAR(10), NumSer NVARCHAR(50),
  CONSTRAINT PK_NSerExis PRIMARY KEY (Artigo, NumSer));
CREATE TABLE CBarras (Codigo NVARCHAR(30), Artigo NVARCHAR(30), Imprime SMALLINT, Qtd FLOAT, Agrupa SMALLINT,
  Unid NVARCHAR(5), Tipo SMALLINT, CONSTRAINT PK_CBarras PRIMARY KEY (Codigo, Artigo));
CREATE TABLE ClArt (Codigo NVARCHAR(30), CL01 NVARCHAR(50), CL02 NVARCHAR(50), CL03 NVARCHAR(50),
  CL04 NVARCHAR(50), CL05 NVARCHAR(50), CL06 NVARCHAR(50), CL07 NVARCHAR(50), CL08 NVARCHAR(50),
  CL09 NVARCHAR(50), CL10 NVARCHAR(50), CONSTRAINT PK_ClArt PRIMARY KEY (Codigo));
CREATE TABLE AjudaCmp (Artigo NVARCHAR(30), Forneced NVARCHAR(15), RefArt NVARCHAR(30), Data DATETIME,
  PrUltFor FLOAT, EncUltCp FLOAT, Desconto NVARCHAR(20), Qtd FLOAT, Doc NVARCHAR(30), Moeda NVARCHAR(5),
  DataPart DATETIME, PrProx FLOAT, DescProx NVARCHAR(20), CustAD1 NVARCHAR(20), CustAD2 NVARCHAR(20),
  CustAD3 NVARCHAR(20), CustAD4 NVARCHAR(20), CustAD5 NVARCHAR(20), PrazoEnt SMALLINT, Descr NVARCHAR(80),
  EanArt NVARCHAR(30), CONSTRAINT PK_AjudaCmp PRIMARY KEY (Artigo, Forneced));
CREATE TABLE AjudaVnd (Artigo NVARCHAR(30), Cliente NVARCHAR(15), RefArt NVARCHAR(30), EanArt NVARCHAR(30),
  Descr NVARCHAR(80), USA_DEFINICOES_ESPECIFICAS_FE SMALLINT, FACTOR_QUANTIDADE FLOAT,
  ACCAO_QUANTIDADE SMALLINT, FACTOR_PRECO FLOAT, ACCAO_PRECO SMALLINT, UNIDADE NVARCHAR(5),
  CONSTRAINT PK_AjudaVnd PRIMARY KEY (Artigo, Cliente));
CREATE TABLE Precos (Artigo NVARCHAR(30), Moeda NVARCHAR(5), LinPrc SMALLINT, DatInic DATETIME, PVP FLOAT,
  PVPIVA FLOAT, PercCfig FLOAT, PercMMar FLOAT, Arredond SMALLINT, Ajustam SMALLINT, ButHist FLOAT,
  DatAct DATETIME, BaseCalc SMALLINT, TpCusto SMALLINT, TpMargem SMALLINT, BcMoeda NVARCHAR(5),
  BcLinha SMALLINT, BaseCIva FLOAT, CONSTRAINT PK_Precos PRIMARY KEY (Artigo, Moeda, LinPrc));
CREATE TABLE ArtIdiom (Artigo NVARCHAR(30), Idioma NVARCHAR(5), Descr NVARCHAR(80),
  CONSTRAINT PK_ArtIdiom PRIMARY KEY (Artigo, Idioma));
CREATE TABLE EcoExcep (Grupo NVARCHAR(6), Familia NVARCHAR(6), SubFam NVARCHAR(6), Artigo NVARCHAR(30),
  EcoValor NVARCHAR(10), QtdExcep FLOAT, NIncDecl SMALLINT);
CREATE TABLE ExcepDes (Grupo NVARCHAR(6), Familia NVARCHAR(6), SubFam NVARCHAR(6), Artigo NVARCHAR(30),
  TipoCalc SMALLINT, Limite1 FLOAT, Perc1 NVARCHAR(20), Limite2 FLOAT, Perc2 NVARCHAR(20), Limite3 FLOAT,
  Perc3 NVARCHAR(20), Limite4 FLOAT, Perc4 NVARCHAR(20), Limite5 FLOAT, Perc5 NVARCHAR(20), DtFim DATETIME,
  DtInicio DATETIME, GrpCli NVARCHAR(6), Cliente NVARCHAR(15), DescCab SMALLINT, Descr NVARCHAR(50),
  Activo SMALLINT, Bonus1 FLOAT, Bonus2 FLOAT, Bonus3 FLOAT, Bonus4 FLOAT, Bonus5 FLOAT);
CREATE TABLE ExepComi (Grupo NVARCHAR(6), Familia NVARCHAR(6), SubFam NVARCHAR(6), GrpCli NVARCHAR(6),
  Cliente NVARCHAR(15), LimSup1 FLOAT, Taxa1 FLOAT, LimSup2 FLOAT, Taxa2 FLOAT, LimSup3 FLOAT, Taxa3 FLOAT,
  LimSup4 FLOAT, Taxa4 FLOAT, LimSup5 FLOAT, Taxa5 FLOAT, Artigo NVARCHAR(30), Descr NVARCHAR(50),
  Activo SMALLINT, DataFim DATETIME, DataIni DATETIME, UsaC SMALLINT);
CREATE TABLE ExcepRsv (Cliente NVARCHAR(15), Grupo NVARCHAR(6), Familia NVARCHAR(6), SubFamil NVARCHAR(6),
  Artigo NVARCHAR(30), DataIni DATETIME, DataFin DATETIME, Classe NVARCHAR(10));
CREATE TABLE ArtOpera (Artigo NVARCHAR(30), Operacao NVARCHAR(10), Seq SMALLINT, Tempo FLOAT,
  UniTempo NVARCHAR(5), Antecede FLOAT, CONSTRAINT PK_ArtOpera PRIMARY KEY (Artigo, Operacao));
CREATE TABLE OperaFac (Artigo NVARCHAR(30), Operacao NVARCHAR(10), Factor NVARCHAR(30), Quantida FLOAT,
  TImputac NVARCHAR(5), CustoTeo FLOAT, Seq SMALLINT,
  CONSTRAINT PK_OperaFac PRIMARY KEY (Artigo, Operacao, Factor));
CREATE TABLE U_Ein_Pst (Artigo NVARCHAR(30), QTPend FLOAT, LinAnu SMALLINT);
CREATE TABLE CDOC_DocStoreContainers (Guid NVARCHAR(40), CorrelationId NVARCHAR(50),
  CONSTRAINT PK_CDOC_DocStoreContainers PRIMARY KEY (Guid));
CREATE TABLE CDOC_DocStoreItems (ItemGuid NVARCHAR(40), ContainerGuid NVARCHAR(40),
  CorrelationId NVARCHAR(50), CorrelationDescription NVARCHAR(100),
  CONSTRAINT PK_CDOC_DocStoreItems PRIMARY KEY (ItemGuid));
CREATE TABLE CDOC_DocStoreItemsLog (ItemGuid NVARCHAR(40), ContainerGuid NVARCHAR(40),
  CorrelationId NVARCHAR(50), CorrelationDescription NVARCHAR(100));
CREATE TABLE DocGcCab (TpDoc NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT, Data DATETIME,
  TpTerc SMALLINT, Terceiro NVARCHAR(15), Sector NVARCHAR(10), Moeda NVARCHAR(5), Processo NVARCHAR(50),
  VNumDoc NVARCHAR(30), Observ NVARCHAR(200), IvaInc SMALLINT, NVias SMALLINT, AreaG SMALLINT,
  NatConta SMALLINT, TpOper SMALLINT, TpFStc SMALLINT, SinalCt SMALLINT, [Convert] SMALLINT, JaLiq SMALLINT,
  CONSTRAINT PK_DocGcCab PRIMARY KEY (TpDoc, Serie, NNumDoc, Ano));
CREATE TABLE DocGcLin (TpDocum NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT, NumLinha SMALLINT,
  TpLinha SMALLINT, Artigo NVARCHAR(30), Descr NVARCHAR(100), Armazem NVARCHAR(10), Unidade NVARCHAR(5),
  Factor FLOAT, Quant FLOAT, QtdOrig FLOAT, PrUnit FLOAT, TxDesc FLOAT, Desconto NVARCHAR(20), Iva FLOAT,
  Valor FLOAT, CCusto NVARCHAR(10), Data DATETIME, MovStc SMALLINT, LinAnu SMALLINT, OrDoc NVARCHAR(5),
  OrAno SMALLINT, OrSerie NVARCHAR(10), OrNum INT, OrLin SMALLINT, VlMovOri FLOAT, VlMovStk FLOAT, Vendedor NVARCHAR(10),
  CONSTRAINT PK_DocGcLin PRIMARY KEY (TpDocum, Serie, NNumDoc, Ano, NumLinha));
CREATE TABLE CLDOCGC (TipoDoc NVARCHAR(5), Serie NVARCHAR(10), NDoc INT, Ano SMALLINT, CL01 NVARCHAR(50),
  CL02 NVARCHAR(50), CL03 NVARCHAR(50), CL04 NVARCHAR(50), CL05 NVARCHAR(50), CL06 NVARCHAR(50),
  CL07 NVARCHAR(50), CL08 NVARCHAR(50), CL09 NVARCHAR(50), CL10 NVARCHAR(50), CL11 NVARCHAR(50),
  CL12 NVARCHAR(50), CL13 NVARCHAR(50), CL14 NVARCHAR(50), CL15 NVARCHAR(50), CL16 NVARCHAR(50),
  CL17 NVARCHAR(50), CL18 NVARCHAR(50), CL19 NVARCHAR(50), CL20 NVARCHAR(50),
  CONSTRAINT PK_CLDOCGC PRIMARY KEY (TipoDoc, Serie, NDoc, Ano));
CREATE TABLE Pendente (TpDoc NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT, TpTerc SMALLINT,
  Terceiro NVARCHAR(15), Data DATETIME, DataVenc DATETIME, VNumDoc NVARCHAR(30), Moeda NVARCHAR(5),
  Valor FLOAT, ValorPend FLOAT, CONSTRAINT PK_Pendente PRIMARY KEY (TpDoc, Serie, NNumDoc, Ano));
CREATE TABLE DocCcCab (TpDoc NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT, Data DATETIME,
  TpTerc SMALLINT, Terceiro NVARCHAR(15), Sector NVARCHAR(10), Moeda NVARCHAR(5), ModoPag NVARCHAR(10),
  BancoEmp NVARCHAR(10), AgenciaEmp NVARCHAR(10), ContaBncEmp NVARCHAR(30), Valor FLOAT, ValorDesc FLOAT,
  NVias SMALLINT, CONSTRAINT PK_DocCcCab PRIMARY KEY (TpDoc, Serie, NNumDoc, Ano));
CREATE TABLE DocCcLin (TpDocum NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT, NumLinha SMALLINT,
  TpDocLiq NVARCHAR(5), SerieLiq NVARCHAR(10), NNumDocLiq INT, AnoLiq SMALLINT, ValorPago FLOAT,
  ValorDesc FLOAT, CONSTRAINT PK_DocCcLin PRIMARY KEY (TpDocum, Serie, NNumDoc, Ano, NumLinha));
CREATE TABLE MovCTB (TpDoc NVARCHAR(5), Serie NVARCHAR(10), NumDoc INT, Ano SMALLINT, NumLinha SMALLINT,
  Conta NVARCHAR(20), Valor FLOAT, RubOrc NVARCHAR(10), CCustOrc NVARCHAR(10), Custeio NVARCHAR(10),
  CONSTRAINT PK_MovCTB PRIMARY KEY (TpDoc, Serie, NumDoc, Ano, NumLinha));
CREATE TABLE IMPRESSA (CHAVE INT, UTILIZ NVARCHAR(20), TPDOC NVARCHAR(5), ANO SMALLINT, SERIE NVARCHAR(10),
  NUMDOC INT, NUMVIA SMALLINT, CERT NVARCHAR(50));
CREATE TABLE VlMedida (Ano SMALLINT, TpDoc NVARCHAR(5), Serie NVARCHAR(10), NumDoc INT, Linha SMALLINT,
  Comp FLOAT, Larg FLOAT, Prof FLOAT, CONSTRAINT PK_VlMedida PRIMARY KEY (Ano, TpDoc, Serie, NumDoc, Linha));
CREATE TABLE U_ISI_VNDLIN (TpDocum NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT,
  NumLinha SMALLINT, RAL NVARCHAR(20),
  CONSTRAINT PK_U_ISI_VNDLIN PRIMARY KEY (TpDocum, Serie, NNumDoc, Ano, NumLinha));
CREATE TABLE U_ISI_CPDOCGCLIN (TpDocum NVARCHAR(5), Serie NVARCHAR(10), NNumDoc INT, Ano SMALLINT,
  NumLinha SMALLINT, FamDescr NVARCHAR(50), ArtAbrev NVARCHAR(30), ArtObserv NVARCHAR(200),
  CONSTRAINT PK_U_ISI_CPDOCGCLIN PRIMARY KEY (TpDocum, Serie, NNumDoc, Ano, NumLinha));
CREATE TABLE velvovoPicking5_DocCab (Pic_Id NVARCHAR(40), Estado SMALLINT, De_Numero INT, De_Ano SMALLINT,
  Preparacao_Id INT, IntegrResultCod INT, IntegrResultTexto NVARCHAR(200),
  CONSTRAINT PK_velvovoPicking5_DocCab PRIMARY KEY (Pic_Id));
CREATE TABLE velvovoPicking5_DocLin (Pic_Id NVARCHAR(40), Artigo NVARCHAR(30), Armazem NVARCHAR(10),
  Quant FLOAT);
CREATE TABLE velvovoPicking5_DocLotesSerie (Pic_Id NVARCHAR(40), Artigo NVARCHAR(30), Lote NVARCHAR(30),
  NumSerie NVARCHAR(50), Quant FLOAT);
CREATE TABLE U_VELVOVO_CONDVNDCLI (Cliente NVARCHAR(15), CondVenda NVARCHAR(10),
  CONSTRAINT PK_U_VELVOVO_CONDVNDCLI PRIMARY KEY (Cliente, CondVenda));
CREATE TABLE U_VELVOVO_CONDVND (CondVenda NVARCHAR(10), Descr NVARCHAR(50), Desconto FLOAT,
  CONSTRAINT PK_U_VELVOVO_CONDVND PRIMARY KEY (CondVenda));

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
