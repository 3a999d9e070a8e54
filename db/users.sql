-- Users that start.sh adds while AA_Utenti is empty (code, name, password, TipoUtente):
-- 0 and 3 see every menu (3 also gets the data checks at start), 2 and the ordinary user 1 lose
-- the restricted menus (2 also the Cashflow toolbar button), SZ gets the SZ menu.
Insert into AA_Utenti (Codice, Nome, Password, TipoUtente) Values
('ADMIN', 'Amministratore', 'admin', 0),
('UTENTE', 'Utente', 'utente', 1),
('LIMITATO', 'Utente limitato', 'limitato', 2),
('CONTROLLO', 'Controllo dati', 'controllo', 3),
('SZ', 'Controllo gestione SZ', 'sz', 1);
