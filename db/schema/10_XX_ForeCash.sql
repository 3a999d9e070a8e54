-- The program's own database: only the tables and columns the code reads or writes.
-- Text is VARCHAR, dates DATETIME, amounts DECIMAL(19,4), integers and ERP enum codes INT,
-- 0/1 flags TINYINT. Primary keys only where an updatable recordset or the generic table
-- editor (riempio_TabellaEdit) has to find a row again.
-- Tables written by INSERT ... VALUES / INSERT ... SELECT without a column list keep their
-- columns in exactly the order of those statements (file:line given at each table).
SET NAMES utf8mb4;
USE XX_ForeCash;

-- Company registry; DatabaseName is the company's ERP database (BC = 1: Business Central
-- company, no ERP database).
CREATE TABLE IF NOT EXISTS AA_Aziende (
  Codice VARCHAR(20) NOT NULL,
  Descrizione VARCHAR(255),
  DatabaseName VARCHAR(128),
  BC TINYINT NOT NULL DEFAULT 0,
  Attiva TINYINT NOT NULL DEFAULT 0,
  Docuware TINYINT NOT NULL DEFAULT 0,
  RagSociale VARCHAR(255),
  AnnoBco INT,
  SequenzaControllo INT NOT NULL DEFAULT 0,
  SequenzaReport INT NOT NULL DEFAULT 0,
  Logo LONGBLOB
);

CREATE TABLE IF NOT EXISTS AA_Aziende_Lettere (
  Codice VARCHAR(20) NOT NULL,
  Lettera LONGBLOB
);

CREATE TABLE IF NOT EXISTS AA_Commesse (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50)
);

-- Edited with riempio_TabellaEdit (Frm_BCo.Verifiche.vb).
CREATE TABLE IF NOT EXISTS AA_ContiImpropri (
  Codice VARCHAR(50) NOT NULL,
  Commessa VARCHAR(50) NOT NULL,
  PRIMARY KEY (Codice, Commessa)
);

CREATE TABLE IF NOT EXISTS AA_Firme (
  Id INT NOT NULL,
  Firma LONGBLOB
);

-- Key/value parameters: Id 19 = BCO year, Id 16 read by Frm_ReportsBCo.
CREATE TABLE IF NOT EXISTS AA_Parametri (
  Id INT NOT NULL,
  Valore VARCHAR(255)
);
-- Parameter 16, the interest rate of "Estratto conto", is read by Frm_ReportsBCo's Load, which
-- cannot open without it.
INSERT INTO AA_Parametri (Id, Valore) SELECT 16, '0' FROM DUAL WHERE NOT EXISTS (SELECT * FROM AA_Parametri WHERE Id = 16);

CREATE TABLE IF NOT EXISTS AA_PdC (
  Pdc VARCHAR(50),
  DescrizioneConto VARCHAR(255),
  PercIVA DECIMAL(19,4)
);

-- Rows 8, 9 and 10 hold the SQL text of reports (Frm_ReportsBCo.ForecastPFN.vb).
CREATE TABLE IF NOT EXISTS AA_Queries (
  Id INT NOT NULL,
  Query TEXT
);

CREATE TABLE IF NOT EXISTS AA_Uffici (
  Ufficio VARCHAR(100),
  Mail VARCHAR(255)
);

-- Users; Password and TipoUtente for LoginForm1 (0 and 3 full rights, 2 restricted).
CREATE TABLE IF NOT EXISTS AA_Utenti (
  Codice VARCHAR(50) NOT NULL,
  Nome VARCHAR(255),
  Password VARCHAR(255),
  TipoUtente INT NOT NULL DEFAULT 1
);

-- Deeds registry, edited with riempio_TabellaEdit (FrmMDI.AttiOrdini.vb).
CREATE TABLE IF NOT EXISTS AT_Commesse (
  Codice VARCHAR(50) NOT NULL PRIMARY KEY
);
CREATE TABLE IF NOT EXISTS AT_Soggetti (
  Codice VARCHAR(50) NOT NULL PRIMARY KEY
);
CREATE TABLE IF NOT EXISTS AT_TipoAtto (
  CodiceTipoAtto VARCHAR(50) NOT NULL PRIMARY KEY
);
CREATE TABLE IF NOT EXISTS AT_Uffici (
  Ufficio VARCHAR(100) NOT NULL PRIMARY KEY
);

-- Business Central imports.
CREATE TABLE IF NOT EXISTS BC_CentriDiCosto (
  Azienda VARCHAR(20),
  Codice VARCHAR(50),
  Descrizione VARCHAR(255)
);

-- Positional: Frm_BCo.ImportaImpropri.vb (13 values). Frm_BCo.BilancioConti.vb selects 14 (one more, [Nome origine]).
CREATE TABLE IF NOT EXISTS BC_MovimentiCoGe (
  Azienda VARCHAR(20),
  Id INT,
  Account VARCHAR(50),
  ValueDate DATETIME,
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  Debit DECIMAL(19,4),
  Credit DECIMAL(19,4),
  AC VARCHAR(10),
  Riga INT,
  Descrizione VARCHAR(255),
  CliFor VARCHAR(50),
  NrDocumento VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS BC_MovimentiGL (
  Azienda VARCHAR(20),
  Id INT,
  Account VARCHAR(50),
  ValueDate DATETIME,
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  Debit DECIMAL(19,4),
  Credit DECIMAL(19,4)
);

-- Positional: Frm_BCo.ImportaContabilita.vb (12 expressions).
CREATE TABLE IF NOT EXISTS BC_MovimentiIndustriale (
  Azienda VARCHAR(20),
  Id INT,
  Account VARCHAR(50),
  ValueDate DATETIME,
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  Debit DECIMAL(19,4),
  Credit DECIMAL(19,4),
  AC VARCHAR(10),
  CentroDiCosto VARCHAR(50),
  NrDocumento VARCHAR(50),
  IdCOGE INT
);

-- Positional: Frm_BCo.PianoConti.vb (4 expressions; the 4th is 1 for balance-sheet accounts).
CREATE TABLE IF NOT EXISTS BC_PianoDeiConti (
  Azienda VARCHAR(20),
  Conto VARCHAR(50),
  Descrizione VARCHAR(255),
  Patrimoniale TINYINT
);

-- Positional: Frm_BCo.Riclassifica.vb (6 values).
CREATE TABLE IF NOT EXISTS `BC_Riclassifiche_P&L` (
  ContoDa VARCHAR(50),
  ContoA VARCHAR(50),
  CCDa VARCHAR(50),
  CCA VARCHAR(50),
  Riga VARCHAR(255),
  DescrizioneRiga VARCHAR(255)
);

-- Budget control (BCo).
CREATE TABLE IF NOT EXISTS BCO_ArchivioBudget (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Pdc VARCHAR(50),
  DataArchiviazione DATETIME,
  MeseComp INT,
  ImportoBudget DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS BCO_ArchivioBudgetDinamico (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Pdc VARCHAR(50),
  Descri VARCHAR(255),
  DataArchiviazione DATETIME,
  AnnoComp INT,
  MeseComp INT,
  ImportoBudget DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS BCO_BudgetRD (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Pdc VARCHAR(50),
  Anno INT,
  ImportoBGTInizio DECIMAL(19,4)
);

-- Edited with riempio_TabellaEdit (Frm_BCo.Verifiche.vb).
CREATE TABLE IF NOT EXISTS BCO_CliForIntercompany (
  Azienda VARCHAR(20) NOT NULL,
  Tipo VARCHAR(10) NOT NULL,
  Codice VARCHAR(50) NOT NULL,
  PRIMARY KEY (Azienda, Tipo, Codice)
);
CREATE TABLE IF NOT EXISTS BCO_ContiPatrimoniali (
  Conto VARCHAR(50) NOT NULL PRIMARY KEY
);

-- Updated in place through a recordset (Frm_BCo.ImportaBudget.vb).
CREATE TABLE IF NOT EXISTS BCO_MovBudgetRD (
  Azienda VARCHAR(20) NOT NULL,
  Commessa VARCHAR(50) NOT NULL,
  PdC VARCHAR(50) NOT NULL,
  Anno INT NOT NULL,
  ImportoBGTInizio DECIMAL(19,4),
  ImportoBGT DECIMAL(19,4),
  PRIMARY KEY (Azienda, Commessa, PdC, Anno)
);

-- IdMov = Max(IdMov) + 1 (Frm_BCo.ImportaBudget.vb); rows deleted through a recordset (Frm_BCo.Voci.vb).
CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVoci (
  IdMov INT NOT NULL PRIMARY KEY,
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  PdC VARCHAR(50),
  Anno INT,
  TipoCliFor INT,
  CliFor VARCHAR(50),
  Descri VARCHAR(255),
  TipoManFin VARCHAR(20),
  SpostaMesi INT,
  Importo DECIMAL(19,4),
  PercIVA DECIMAL(19,4),
  DataAgg DATETIME,
  Utente VARCHAR(50)
);

-- Positional: Frm_BCo.AssociaAnalitica.vb (11 values).
CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVociMovAnaR (
  Azienda VARCHAR(20),
  IdMovAna INT,
  Riga INT,
  IdMov INT,
  Pdc VARCHAR(50),
  Commessa VARCHAR(50),
  DtaComp DATETIME,
  DebitCreditSign INT,
  Importo DECIMAL(19,4),
  Anno INT,
  Stato VARCHAR(10)
);

-- Positional: Frm_BCo.Voci.vb (6 values; the snapshot is kept per company and year).
CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVociMovAnaRCompleto (
  Azienda VARCHAR(20),
  IdMovAna INT,
  Riga INT,
  Stato VARCHAR(10),
  IdMov INT,
  Anno INT
);

CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVociSingole (
  Azienda VARCHAR(20),
  Anno INT,
  Pdc VARCHAR(50),
  Commessa VARCHAR(50),
  CliFor VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVociSingole_New (
  Azienda VARCHAR(20),
  Anno INT,
  Pdc VARCHAR(50),
  Commessa VARCHAR(50),
  CliFor VARCHAR(50)
);

-- Positional: Frm_BCo.AssociaAnalitica.vb (9 values), same order as the AddNew of Frm_BCo.ImportaBudget.vb.
CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVociTempi (
  IdMovTempi INT,
  IdMov INT,
  AnnoComp INT,
  MeseComp INT,
  AnnoFin INT,
  MeseFin INT,
  ImportoBudget DECIMAL(19,4),
  ImportoCons DECIMAL(19,4),
  ImportoBudgetStorico DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS BCO_MovBudgetRDVociUniche (
  Azienda VARCHAR(20),
  Anno INT,
  Pdc VARCHAR(50),
  Commessa VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS BCO_PNotaRGenRisc (
  Azienda VARCHAR(20),
  IdPNota INT,
  Riga INT,
  Stato VARCHAR(10)
);

CREATE TABLE IF NOT EXISTS BCO_TipiRettifica (
  TipoRettifica INT,
  DescrRettifica VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS BCO_ZAggregaCosti (
  Liv0 VARCHAR(50),
  Liv2 VARCHAR(50),
  DescriLivo VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS BCO_ZAggregaCosti_Commesse (
  Ordine INT,
  Liv0 VARCHAR(50),
  Liv1 VARCHAR(50),
  Liv2 VARCHAR(50),
  Descri VARCHAR(255),
  Scratch TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS BCO_ZRiclassifica_PDC_DB (
  ID_Az VARCHAR(20),
  Conto VARCHAR(50),
  Descri VARCHAR(255),
  Riclassifica VARCHAR(50),
  RiclAgg VARCHAR(50),
  Riclassifica_GS_C VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS BCO_ZRiclassifica_PDC_DB_StatoPatrimoniale (
  Id_Az VARCHAR(20),
  Conto VARCHAR(50),
  RigaDare VARCHAR(50),
  RigaAvere VARCHAR(50)
);

-- Building-site control (CC).
CREATE TABLE IF NOT EXISTS CC_Archivio_Autorizzazioni (
  Azienda VARCHAR(20),
  IdOfferta VARCHAR(50),
  Riga INT,
  DtaApprovazione DATETIME
);

-- Family CC_BudgetStorico_<SuffissoTabelle>. Positional: FrmMDI.Avvio.vb (_CC and _IE), 3 values.
CREATE TABLE IF NOT EXISTS CC_BudgetStorico_CC (
  Commessa VARCHAR(50),
  CentroDiCosto VARCHAR(50),
  Importo DECIMAL(19,4)
);
CREATE TABLE IF NOT EXISTS CC_BudgetStorico_IE LIKE CC_BudgetStorico_CC;

CREATE TABLE IF NOT EXISTS CC_CentriDiCosto (
  Codice VARCHAR(50),
  Descrizione VARCHAR(255),
  NuovaDescrizione VARCHAR(255),
  CME VARCHAR(50),
  Ordinamento INT
);

CREATE TABLE IF NOT EXISTS CC_CME (
  Codice VARCHAR(50),
  Commessa VARCHAR(50),
  Livello INT,
  Importo DECIMAL(19,4)
);

-- NomeDatabase: ERP database of the company (like AA_Aziende.DatabaseName).
CREATE TABLE IF NOT EXISTS CC_CommesseGruppo (
  Commessa VARCHAR(50),
  Azienda VARCHAR(20),
  Sequenza INT,
  `DescrizioneAttività` VARCHAR(255),
  CodFornCommittente VARCHAR(50),
  NomeDatabase VARCHAR(128),
  Budget DECIMAL(19,4),
  Committente TINYINT NOT NULL DEFAULT 0,
  Progettazione TINYINT NOT NULL DEFAULT 0,
  AnnoPartenza INT
);

CREATE TABLE IF NOT EXISTS CC_CommesseGruppo_Budget (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Importo DECIMAL(19,4),
  ImportoActual DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS CC_Documenti (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Fornitore VARCHAR(50),
  TipoDocumento INT,
  DtaDoc DATETIME,
  Imponibile DECIMAL(19,4),
  Acconto DECIMAL(19,4),
  StornoAcconto DECIMAL(19,4),
  TAG DECIMAL(19,4),
  StornoTAG DECIMAL(19,4),
  Pagato DECIMAL(19,4)
);

-- Family CC_Fatturato_Correzioni_<SuffissoTabelle>.
CREATE TABLE IF NOT EXISTS CC_Fatturato_Correzioni_CC (
  Commessa VARCHAR(50),
  CentroDiCosto VARCHAR(50),
  Fornitore VARCHAR(50),
  IdOfferta INT,
  NrOfferta VARCHAR(50),
  DtaOfferta DATETIME,
  Autorizzato DECIMAL(19,4),
  FornitoreOrd VARCHAR(50),
  IdOrdForStd INT,
  NrOrdForInt VARCHAR(50),
  DtaOrdFor DATETIME,
  DescrizioneOrd VARCHAR(255),
  Ordinato DECIMAL(19,4),
  FornitoreSAL VARCHAR(50),
  IdSAL INT,
  NrSAL VARCHAR(50),
  DtaSAL DATETIME,
  DescrSAL VARCHAR(255),
  Eseguito DECIMAL(19,4),
  IdPartita INT,
  NrFT VARCHAR(50),
  DtaFT DATETIME,
  Fatturato DECIMAL(19,4),
  Acconto DECIMAL(19,4),
  ChiusuraAcconto DECIMAL(19,4),
  TAG DECIMAL(19,4),
  SvincoloTAG DECIMAL(19,4),
  Totale DECIMAL(19,4)
);
CREATE TABLE IF NOT EXISTS CC_Fatturato_Correzioni_IE LIKE CC_Fatturato_Correzioni_CC;

-- Filled by Frm_ImportaExcel through AddNew.
CREATE TABLE IF NOT EXISTS CC_Immobili (
  Commessa VARCHAR(50),
  Edificio VARCHAR(50),
  Piano VARCHAR(50),
  Numero VARCHAR(50),
  Destinazione VARCHAR(255),
  Tipologia VARCHAR(255),
  SuperficeCommerciale DECIMAL(19,4),
  Budget DECIMAL(19,4),
  PrezzoVendita DECIMAL(19,4),
  IncassoPreliminare DECIMAL(19,4),
  PrezzoMq DECIMAL(19,4),
  Nominativo VARCHAR(255),
  DataPreliminare DATETIME,
  DataRogito DATETIME
);

-- Family CC_PAGATO_DAPAGARE_<SuffissoTabelle or company code>.
CREATE TABLE IF NOT EXISTS CC_PAGATO_DAPAGARE_CC (
  Job VARCHAR(50),
  Supplier VARCHAR(50),
  CostCenter VARCHAR(50),
  DataChiusura DATETIME,
  PAGATO DECIMAL(19,4),
  DAPAGARE DECIMAL(19,4)
);
CREATE TABLE IF NOT EXISTS CC_PAGATO_DAPAGARE_IE LIKE CC_PAGATO_DAPAGARE_CC;

-- Family CC_TAG_<SuffissoTabelle>, also read as XX_ForeCash.dbo.CC_TAG_<sfx>.
CREATE TABLE IF NOT EXISTS CC_TAG_CC (
  Commessa VARCHAR(50),
  IdOrd INT,
  IdPartita INT
);
CREATE TABLE IF NOT EXISTS CC_TAG_IE LIKE CC_TAG_CC;

-- DocuWare documents.
CREATE TABLE IF NOT EXISTS DW_Documenti (
  Id INT,
  IdDoc INT,
  CodDocumento VARCHAR(20),
  TipoDocumento INT,
  Numero VARCHAR(50),
  Data DATETIME,
  Protocollo VARCHAR(50),
  DataProtocollo DATETIME,
  CliFor VARCHAR(50),
  Barcode VARCHAR(100),
  RIF_PAGAMENTO VARCHAR(50),
  Stato_DW VARCHAR(50)
);

-- Positional: Frm_GHInput.vb:195 (11 values; the last three, always 0, are named by position).
CREATE TABLE IF NOT EXISTS GH_Budget (
  Azienda VARCHAR(20),
  Anno INT,
  PdC VARCHAR(50),
  Mese INT,
  Periodo INT,
  Budget DECIMAL(19,4),
  Approvato DECIMAL(19,4),
  ExtraBudget DECIMAL(19,4),
  Valore9 DECIMAL(19,4),
  Valore10 DECIMAL(19,4),
  Valore11 DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS GH_Conti (
  Azienda VARCHAR(20),
  PdC VARCHAR(50),
  Descrizione VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS GH_FattureExtraModuloAcquisti (
  IdOrdine INT,
  RigaOrdine INT,
  IdBolla INT,
  RigaBolla INT,
  NFattura INT,
  DataFattura DATETIME,
  Importo DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS HomeBanking (
  `Data Contabile` VARCHAR(20),
  `Descrizioni Aggiuntive` VARCHAR(1000),
  Dare DECIMAL(19,4),
  Avere DECIMAL(19,4)
);

-- Projects.
CREATE TABLE IF NOT EXISTS PJ_ProgettiH (
  Id INT,
  Commessa VARCHAR(50),
  VersioneMaster TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS PJ_ProgettiR (
  Id INT,
  SubRiga INT,
  TipoRiga INT,
  Qta DECIMAL(19,4),
  PzzoUnitario DECIMAL(19,4)
);

-- Deadline control. The lock flag is read and written by position, Fields(1)
-- (Frm_ControlloScadenze_US.vb:39, 203): it must be the second column.
CREATE TABLE IF NOT EXISTS SC_LockControlloScadenze (
  Id INT NOT NULL PRIMARY KEY,
  Bloccato TINYINT NOT NULL DEFAULT 0
);

-- Positional: Frm_ControlloScadenze_US.vb:52, 64, 75, 86 (3 values).
CREATE TABLE IF NOT EXISTS SC_Mail (
  Codice INT,
  UfficioCompetente VARCHAR(100),
  Avviso INT
);

-- Updated in place through recordsets (Frm_ControlloScadenze_US.vb:48-89).
CREATE TABLE IF NOT EXISTS SC_Scadenze (
  Codice INT NOT NULL PRIMARY KEY,
  Azienda VARCHAR(20),
  Oggetto VARCHAR(255),
  RagSocSoggetto VARCHAR(255),
  UfficioCompetente VARCHAR(100),
  Scadenza DATETIME,
  GG_Preavviso INT,
  Rinnovato TINYINT NOT NULL DEFAULT 0,
  ContrattoChiuso TINYINT NOT NULL DEFAULT 0,
  Avviso1 TINYINT NOT NULL DEFAULT 0,
  Avviso2 TINYINT NOT NULL DEFAULT 0,
  Avviso3 TINYINT NOT NULL DEFAULT 0,
  DtaUltimoInvioMail DATETIME
);

CREATE TABLE IF NOT EXISTS SC_UltimoControlloScadenze (
  Id INT NOT NULL,
  UltimaEsecuzione DATETIME
);

-- Staging tables filled from Excel sheets by SqlBulkCopy (by position) and read by name.
CREATE TABLE IF NOT EXISTS Scr_BC_MovimentiCG_Excel (
  `Data di registrazione` VARCHAR(50),
  `Nr. documento` VARCHAR(50),
  `Nr. conto C/G` VARCHAR(50),
  `Descrizione` VARCHAR(255),
  `Importo` VARCHAR(50),
  `Dare` VARCHAR(50),
  `Avere` VARCHAR(50),
  `Nr. origine` VARCHAR(50),
  `Nome origine` VARCHAR(255),
  `Nr. movimento` VARCHAR(50)
);

-- The 4th sheet column is the registration date (Frm_BCo.ImportaContabilita.vb).
CREATE TABLE IF NOT EXISTS Scr_BC_MovimentiIndustriale_Excel (
  `Nr. movimento` VARCHAR(50),
  `Nr. tipo di costo` VARCHAR(50),
  `Codice Centro di Costo` VARCHAR(50),
  `Data di registrazione` VARCHAR(50),
  `Importo` VARCHAR(50),
  `Dare` VARCHAR(50),
  `Avere` VARCHAR(50),
  `Nr. documento` VARCHAR(50),
  `Nr. movimento C/G` VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS Scr_BC_PianoDeiConti_Excel (
  `Nr.` VARCHAR(50),
  `Nome` VARCHAR(255),
  `Economico/Patrimoniale` VARCHAR(50)
);

-- Filled by the procedures of 30_procedures.sql. Scr_MA_ChartOfAccounts_AD is UNIONed as
-- SELECT * with three columns (Frm_BCo.Riclassifica.vb): exactly these three, in this order.
CREATE TABLE IF NOT EXISTS Scr_MA_ChartOfAccounts_AD (
  Azienda VARCHAR(20),
  Account VARCHAR(50),
  Description VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS Scr_MA_CostAccEntriesDetail_AD (
  Azienda VARCHAR(20),
  EntryId INT,
  Line INT,
  Job VARCHAR(50),
  CodeType INT,
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  AccrualDate DATETIME
);

CREATE TABLE IF NOT EXISTS Scr_MA_PurchaseOrd_App_AD (
  Utente VARCHAR(50),
  Azienda VARCHAR(20),
  DatabaseName VARCHAR(128),
  PurchaseOrdId INT,
  InternalOrdNo VARCHAR(50),
  CompanyName VARCHAR(255)
);

-- Cash flow. Most XX_ tables are only read whole (SELECT *, Excel export of FrmMDI.CashFlow.vb,
-- grids): where the code names no column, they hold a company and an amount.
CREATE TABLE IF NOT EXISTS XX_Actual (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Gruppo VARCHAR(50),
  CliFor VARCHAR(50),
  Pdc VARCHAR(50),
  IdMov INT,
  Riga INT,
  DataReg DATETIME,
  AnnoFin INT,
  MeseFin INT
);
CREATE TABLE IF NOT EXISTS XX_Actual_Fittizie LIKE XX_Actual;

CREATE TABLE IF NOT EXISTS XX_BCORettificato_New (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Pdc VARCHAR(50),
  Riga INT,
  MeseComp INT,
  Importo DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS XX_BilanciPerCommesse (
  Azienda VARCHAR(20),
  Commessa VARCHAR(50),
  Account VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS XX_Partite (
  IdPartite INT,
  Azienda VARCHAR(20),
  Gruppo VARCHAR(50),
  Commessa VARCHAR(50),
  CliFor VARCHAR(50),
  RagSoCliFor VARCHAR(255),
  Riga INT,
  Bloccata TINYINT NOT NULL DEFAULT 0,
  TbModified DATETIME
);

CREATE TABLE IF NOT EXISTS XX_Fidi (
  Azienda VARCHAR(20),
  Importo DECIMAL(19,4)
);
CREATE TABLE IF NOT EXISTS XX_IVA LIKE XX_Fidi;
CREATE TABLE IF NOT EXISTS XX_PartiteAcconti LIKE XX_Fidi;
CREATE TABLE IF NOT EXISTS XX_PrevisionaliExtra LIKE XX_Fidi;
CREATE TABLE IF NOT EXISTS XX_RegFineMese LIKE XX_Fidi;
CREATE TABLE IF NOT EXISTS XX_SaldiBanca LIKE XX_Fidi;
CREATE TABLE IF NOT EXISTS XX_SaldiBancaMese LIKE XX_Fidi;
CREATE TABLE IF NOT EXISTS XX_SaldiBancaMese_Fittizie LIKE XX_Fidi;
