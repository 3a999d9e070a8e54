-- The ERP (MA_) tables of each group company's database: only the tables and columns the
-- program uses. They are written once in Briririo_Net and copied with CREATE TABLE ... LIKE
-- into DorbeVan_Net (another company database is added the same way).
-- Enum columns (DebitCreditSign, CodeType, DocumentType, ...) hold the ERP's INT codes.
-- Primary keys only where the program deletes rows through a recordset (Frm_BCo.Verifiche.vb).
-- MA_ChartOfAccounts keeps Account, Description as its first two columns: Frm_ListaVoci reads
-- the description by position.
SET NAMES utf8mb4;
USE Briririo_Net;

CREATE TABLE IF NOT EXISTS MA_Banks (
  Bank VARCHAR(50),
  Description VARCHAR(255),
  Address VARCHAR(255),
  City VARCHAR(100),
  County VARCHAR(50),
  ZIPCode VARCHAR(20),
  PreferredCA VARCHAR(50),
  Account VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_BanksAccounts (
  Bank VARCHAR(50),
  Account VARCHAR(50),
  IBAN VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_ChartOfAccounts (
  Account VARCHAR(50),
  Description VARCHAR(255),
  CIExternalCode VARCHAR(50),
  Disabled TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS MA_ChartOfAccountsBalances (
  Account VARCHAR(50),
  BalanceYear INT,
  BalanceMonth INT,
  BalanceType INT,
  Debit DECIMAL(19,4),
  Credit DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_Company (
  CompanyName VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS MA_CostAccEntries (
  EntryId INT NOT NULL PRIMARY KEY,
  JournalEntryId INT,
  CrRefId INT,
  CrRefSubId INT,
  Account VARCHAR(50),
  CustSuppType INT,
  CustSupp VARCHAR(50),
  CodeType INT,
  RefNo VARCHAR(50),
  Notes VARCHAR(255),
  TotalAmount DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_CostAccEntriesDetail (
  EntryId INT,
  Line INT,
  Account VARCHAR(50),
  Job VARCHAR(50),
  CostCenter VARCHAR(50),
  Item VARCHAR(50),
  CodeType INT,
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  Perc DECIMAL(19,4),
  AccrualDate DATETIME,
  PostingDate DATETIME,
  Notes VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS MA_CostCenters (
  CostCenter VARCHAR(50),
  Description VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS MA_CustQuotasDetail (
  Customer VARCHAR(50),
  Job VARCHAR(50),
  TaxableAmount DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_CustSupp (
  CustSuppType INT,
  CustSupp VARCHAR(50),
  CompanyName VARCHAR(255),
  Address VARCHAR(255),
  City VARCHAR(100),
  County VARCHAR(50),
  ZIPCode VARCHAR(20),
  ExternalCode VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_CustSuppCustomerOptions (
  CustSuppType INT,
  Customer VARCHAR(50),
  Category VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_CustSuppSupplierOptions (
  CustSuppType INT,
  Supplier VARCHAR(50),
  Category VARCHAR(50),
  SupplierSpecification VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_Fees (
  PymtSchedId INT,
  WithHoldingTax DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_JobGroups (
  GroupCode VARCHAR(50),
  Description VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS MA_Jobs (
  Job VARCHAR(50),
  Description VARCHAR(255),
  GroupCode VARCHAR(50),
  ContactPerson VARCHAR(255),
  ProjectCode VARCHAR(50),
  Disabled TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS MA_JournalEntries (
  JournalEntryId INT NOT NULL PRIMARY KEY,
  RefNo VARCHAR(50),
  DocNo VARCHAR(50),
  AccTpl VARCHAR(20),
  DocumentDate DATETIME,
  PostingDate DATETIME,
  AccrualDate DATETIME
);

CREATE TABLE IF NOT EXISTS MA_JournalEntriesGLDetail (
  JournalEntryId INT,
  Line INT,
  SubId INT,
  Account VARCHAR(50),
  CustSupp VARCHAR(50),
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  AccRsn VARCHAR(20),
  Nature INT,
  Notes VARCHAR(255),
  PostingDate DATETIME,
  AccrualDate DATETIME,
  ValueDate DATETIME,
  StartingOfUseDate DATETIME,
  EndingOfUseDate DATETIME,
  AccrualDeferralTot DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_PurchaseDoc (
  PurchaseDocId INT,
  DocumentType INT,
  DocNo VARCHAR(50),
  DocumentDate DATETIME,
  Supplier VARCHAR(50),
  SupplierDocNo VARCHAR(50),
  SupplierDocDate DATETIME,
  Job VARCHAR(50),
  CostCenter VARCHAR(50),
  OurReference VARCHAR(255),
  JournalEntryId INT,
  PymtSchedId INT,
  Invoiced TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS MA_PurchaseDocDetail (
  PurchaseDocId INT,
  Line INT,
  SubId INT,
  DocumentType INT,
  DocumentDate DATETIME,
  Supplier VARCHAR(50),
  Item VARCHAR(50),
  Description VARCHAR(255),
  Job VARCHAR(50),
  CostCenter VARCHAR(50),
  Department VARCHAR(50),
  `OffSet` VARCHAR(50),
  Packing VARCHAR(20),
  Notes VARCHAR(255),
  PurchaseOrdId INT,
  PurchaseOrdNo VARCHAR(50),
  PurchaseOrdPos INT,
  BillOfLadingId INT,
  BillOfLadingLine INT,
  ReferenceDocumentId INT,
  ReferenceDocSubId INT,
  TaxableAmount DECIMAL(19,4),
  TaxAmount DECIMAL(19,4),
  TaxCode VARCHAR(20)
);

CREATE TABLE IF NOT EXISTS MA_PurchaseDocShipping (
  PurchaseDocId INT,
  NoOfPacks DECIMAL(19,4),
  NetWeight DECIMAL(19,4),
  GrossWeight DECIMAL(19,4),
  GrossVolume DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_PurchaseOrd (
  PurchaseOrdId INT,
  InternalOrdNo VARCHAR(50),
  OrderDate DATETIME,
  ExpectedDeliveryDate DATETIME,
  Supplier VARCHAR(50),
  OurReference VARCHAR(255),
  Job VARCHAR(50),
  CostCenter VARCHAR(50)
);

-- ReferenceDocNo = 'OK' marks an approved order line.
CREATE TABLE IF NOT EXISTS MA_PurchaseOrdDetails (
  PurchaseOrdId INT,
  Line INT,
  Position INT,
  LineType INT,
  Item VARCHAR(50),
  Description VARCHAR(255),
  Job VARCHAR(50),
  CostCenter VARCHAR(50),
  `OffSet` VARCHAR(50),
  Notes VARCHAR(255),
  OrderDate DATETIME,
  ExpectedDeliveryDate DATETIME,
  SuppQuotaId INT,
  ReferenceDocNo VARCHAR(50),
  Supplier VARCHAR(50),
  TaxableAmount DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_PurchaseOrdShipping (
  PurchaseOrdId INT,
  NetWeight DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_PyblsRcvbls (
  PymtSchedId INT,
  CustSuppType INT,
  CustSupp VARCHAR(50),
  DocumentDate DATETIME,
  Job VARCHAR(50),
  LogNo VARCHAR(50),
  Payment VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_PyblsRcvblsDetails (
  PymtSchedId INT,
  InstallmentType INT,
  InstallmentDate DATETIME,
  OpeningDate DATETIME,
  CustSuppType INT,
  CustSupp VARCHAR(50),
  DebitCreditSign INT,
  Amount DECIMAL(19,4),
  CRRefType INT,
  JournalEntryId INT
);

CREATE TABLE IF NOT EXISTS MA_SaleDoc (
  SaleDocId INT,
  DocumentType INT,
  DocNo VARCHAR(50),
  DocumentDate DATETIME,
  CustSuppType INT,
  CustSupp VARCHAR(50),
  PymtSchedId INT
);

CREATE TABLE IF NOT EXISTS MA_SaleDocDetail (
  SaleDocId INT,
  DocumentType INT,
  DocumentDate DATETIME,
  CustSupp VARCHAR(50),
  Job VARCHAR(50),
  `OffSet` VARCHAR(50),
  ReferenceDocumentId INT,
  TaxableAmount DECIMAL(19,4)
);

CREATE TABLE IF NOT EXISTS MA_SuppQuotas (
  SuppQuotaId INT,
  QuotationNo VARCHAR(50),
  QuotationDate DATETIME,
  Supplier VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS MA_SuppQuotasDetail (
  SuppQuotaId INT,
  Supplier VARCHAR(50),
  Job VARCHAR(50),
  CostCenter VARCHAR(50),
  Description VARCHAR(255),
  Notes VARCHAR(255),
  ReferenceDocNo VARCHAR(50),
  TaxableAmount DECIMAL(19,4)
);

USE DorbeVan_Net;
CREATE TABLE IF NOT EXISTS MA_Banks LIKE Briririo_Net.MA_Banks;
CREATE TABLE IF NOT EXISTS MA_BanksAccounts LIKE Briririo_Net.MA_BanksAccounts;
CREATE TABLE IF NOT EXISTS MA_ChartOfAccounts LIKE Briririo_Net.MA_ChartOfAccounts;
CREATE TABLE IF NOT EXISTS MA_ChartOfAccountsBalances LIKE Briririo_Net.MA_ChartOfAccountsBalances;
CREATE TABLE IF NOT EXISTS MA_Company LIKE Briririo_Net.MA_Company;
CREATE TABLE IF NOT EXISTS MA_CostAccEntries LIKE Briririo_Net.MA_CostAccEntries;
CREATE TABLE IF NOT EXISTS MA_CostAccEntriesDetail LIKE Briririo_Net.MA_CostAccEntriesDetail;
CREATE TABLE IF NOT EXISTS MA_CostCenters LIKE Briririo_Net.MA_CostCenters;
CREATE TABLE IF NOT EXISTS MA_CustQuotasDetail LIKE Briririo_Net.MA_CustQuotasDetail;
CREATE TABLE IF NOT EXISTS MA_CustSupp LIKE Briririo_Net.MA_CustSupp;
CREATE TABLE IF NOT EXISTS MA_CustSuppCustomerOptions LIKE Briririo_Net.MA_CustSuppCustomerOptions;
CREATE TABLE IF NOT EXISTS MA_CustSuppSupplierOptions LIKE Briririo_Net.MA_CustSuppSupplierOptions;
CREATE TABLE IF NOT EXISTS MA_Fees LIKE Briririo_Net.MA_Fees;
CREATE TABLE IF NOT EXISTS MA_JobGroups LIKE Briririo_Net.MA_JobGroups;
CREATE TABLE IF NOT EXISTS MA_Jobs LIKE Briririo_Net.MA_Jobs;
CREATE TABLE IF NOT EXISTS MA_JournalEntries LIKE Briririo_Net.MA_JournalEntries;
CREATE TABLE IF NOT EXISTS MA_JournalEntriesGLDetail LIKE Briririo_Net.MA_JournalEntriesGLDetail;
CREATE TABLE IF NOT EXISTS MA_PurchaseDoc LIKE Briririo_Net.MA_PurchaseDoc;
CREATE TABLE IF NOT EXISTS MA_PurchaseDocDetail LIKE Briririo_Net.MA_PurchaseDocDetail;
CREATE TABLE IF NOT EXISTS MA_PurchaseDocShipping LIKE Briririo_Net.MA_PurchaseDocShipping;
CREATE TABLE IF NOT EXISTS MA_PurchaseOrd LIKE Briririo_Net.MA_PurchaseOrd;
CREATE TABLE IF NOT EXISTS MA_PurchaseOrdDetails LIKE Briririo_Net.MA_PurchaseOrdDetails;
CREATE TABLE IF NOT EXISTS MA_PurchaseOrdShipping LIKE Briririo_Net.MA_PurchaseOrdShipping;
CREATE TABLE IF NOT EXISTS MA_PyblsRcvbls LIKE Briririo_Net.MA_PyblsRcvbls;
CREATE TABLE IF NOT EXISTS MA_PyblsRcvblsDetails LIKE Briririo_Net.MA_PyblsRcvblsDetails;
CREATE TABLE IF NOT EXISTS MA_SaleDoc LIKE Briririo_Net.MA_SaleDoc;
CREATE TABLE IF NOT EXISTS MA_SaleDocDetail LIKE Briririo_Net.MA_SaleDocDetail;
CREATE TABLE IF NOT EXISTS MA_SuppQuotas LIKE Briririo_Net.MA_SuppQuotas;
CREATE TABLE IF NOT EXISTS MA_SuppQuotasDetail LIKE Briririo_Net.MA_SuppQuotasDetail;

-- The companies that only "Report spese straordinarie" reads (Mod_Stampa.vb:395-404).
USE Dallarix_Net;
CREATE TABLE IF NOT EXISTS MA_PurchaseDocDetail LIKE Briririo_Net.MA_PurchaseDocDetail;
USE NorneDex_Net;
CREATE TABLE IF NOT EXISTS MA_PurchaseDocDetail LIKE Briririo_Net.MA_PurchaseDocDetail;
USE ZensaRo_Net;
CREATE TABLE IF NOT EXISTS MA_PurchaseDocDetail LIKE Briririo_Net.MA_PurchaseDocDetail;
