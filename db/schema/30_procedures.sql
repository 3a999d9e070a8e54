-- The three stored procedures the program calls on its own database. Each one refills a Scr_
-- table, read by the caller right after the call, from the ERP database of every company that
-- has one (AA_Aziende with BC = 0 and a DatabaseName). The database name is an identifier, so
-- it is spliced in quoted; the values go in as parameters.
SET NAMES utf8mb4;
USE XX_ForeCash;

DELIMITER //

-- Chart of accounts of every company (Azienda, Account, Description), for Frm_BCo.ImportaBudget.vb,
-- Frm_BCo.BilancioConti.vb and Frm_BCo.Riclassifica.vb.
CREATE OR REPLACE PROCEDURE MA_ChartOfAccounts_AD()
BEGIN
  DECLARE Fine INT DEFAULT 0;
  DECLARE Az VARCHAR(20);
  DECLARE NomeDb VARCHAR(128);
  DECLARE Aziende CURSOR FOR
    SELECT Codice, DatabaseName FROM AA_Aziende WHERE BC = 0 AND IFNULL(DatabaseName, '') <> '' ORDER BY Codice;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET Fine = 1;

  DELETE FROM Scr_MA_ChartOfAccounts_AD;
  OPEN Aziende;
  Ciclo: LOOP
    FETCH Aziende INTO Az, NomeDb;
    IF Fine THEN LEAVE Ciclo; END IF;
    PREPARE Istruzione FROM CONCAT(
      'INSERT INTO Scr_MA_ChartOfAccounts_AD (Azienda, Account, Description) ',
      'SELECT ?, Account, Description FROM `', REPLACE(NomeDb, '`', '``'), '`.MA_ChartOfAccounts');
    EXECUTE Istruzione USING Az;
    DEALLOCATE PREPARE Istruzione;
  END LOOP;
  CLOSE Aziende;
END//

-- Cost accounting entry lines of every company, tagged with the company code, for
-- Frm_BCo.Verifiche.vb and Frm_BCo.Risconti.vb.
CREATE OR REPLACE PROCEDURE MA_CostAccEntriesDetail_AD()
BEGIN
  DECLARE Fine INT DEFAULT 0;
  DECLARE Az VARCHAR(20);
  DECLARE NomeDb VARCHAR(128);
  DECLARE Aziende CURSOR FOR
    SELECT Codice, DatabaseName FROM AA_Aziende WHERE BC = 0 AND IFNULL(DatabaseName, '') <> '' ORDER BY Codice;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET Fine = 1;

  DELETE FROM Scr_MA_CostAccEntriesDetail_AD;
  OPEN Aziende;
  Ciclo: LOOP
    FETCH Aziende INTO Az, NomeDb;
    IF Fine THEN LEAVE Ciclo; END IF;
    PREPARE Istruzione FROM CONCAT(
      'INSERT INTO Scr_MA_CostAccEntriesDetail_AD (Azienda, EntryId, Line, Job, CodeType, DebitCreditSign, Amount, AccrualDate) ',
      'SELECT ?, EntryId, Line, Job, CodeType, DebitCreditSign, Amount, AccrualDate FROM `',
      REPLACE(NomeDb, '`', '``'), '`.MA_CostAccEntriesDetail');
    EXECUTE Istruzione USING Az;
    DEALLOCATE PREPARE Istruzione;
  END LOOP;
  CLOSE Aziende;
END//

-- Purchase orders awaiting approval, for the list "Elenco ordini da approvare" of user Utente
-- (FrmMDI.AttiOrdini.vb): every order of every company with a line not yet approved
-- (MA_PurchaseOrdDetails.ReferenceDocNo other than 'OK'), with its supplier's name (supplier
-- CustSuppType 3211265). The user's previous rows are replaced; other users' rows stay.
CREATE OR REPLACE PROCEDURE MA_PurchaseOrd_App_AD(IN Utente VARCHAR(50))
BEGIN
  DECLARE Fine INT DEFAULT 0;
  DECLARE Az VARCHAR(20);
  DECLARE NomeDb VARCHAR(128);
  DECLARE Db VARCHAR(260);
  DECLARE Aziende CURSOR FOR
    SELECT Codice, DatabaseName FROM AA_Aziende WHERE BC = 0 AND IFNULL(DatabaseName, '') <> '' ORDER BY Codice;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET Fine = 1;

  -- The column is qualified: an unqualified Utente here would be the parameter.
  DELETE FROM Scr_MA_PurchaseOrd_App_AD WHERE Scr_MA_PurchaseOrd_App_AD.Utente = Utente;
  OPEN Aziende;
  Ciclo: LOOP
    FETCH Aziende INTO Az, NomeDb;
    IF Fine THEN LEAVE Ciclo; END IF;
    SET Db = CONCAT('`', REPLACE(NomeDb, '`', '``'), '`');
    PREPARE Istruzione FROM CONCAT(
      'INSERT INTO Scr_MA_PurchaseOrd_App_AD (Utente, Azienda, DatabaseName, PurchaseOrdId, InternalOrdNo, CompanyName) ',
      'SELECT ?, ?, ?, O.PurchaseOrdId, O.InternalOrdNo, S.CompanyName FROM ', Db, '.MA_PurchaseOrd AS O ',
      'LEFT JOIN ', Db, '.MA_CustSupp AS S ON S.CustSupp = O.Supplier AND S.CustSuppType = 3211265 ',
      'WHERE EXISTS (SELECT 1 FROM ', Db, '.MA_PurchaseOrdDetails AS D ',
      'WHERE D.PurchaseOrdId = O.PurchaseOrdId AND IFNULL(D.ReferenceDocNo, '''') <> ''OK'')');
    EXECUTE Istruzione USING Utente, Az, NomeDb;
    DEALLOCATE PREPARE Istruzione;
  END LOOP;
  CLOSE Aziende;
END//

DELIMITER ;
