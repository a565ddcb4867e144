-- DEMONOVA: the 'new' company database for 006_DocumentosIniciais (section [SQLBDNOVA]).
-- Same tables as DEMO.sql, masters only (company, types, series, sectors, warehouses,
-- articles with no stock, clients, suppliers), no documents, stock, lots or pending items.
-- Plain T-SQL, each statement ends with a semicolon at the end of a line.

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
