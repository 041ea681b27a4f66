-- Framework, ogni database: tabelle bloccate dagli utenti
CREATE TABLE S510Blocchi (PK_Tabella VARCHAR(64) NOT NULL PRIMARY KEY, S510_SiglaUtente VARCHAR(20) NOT NULL);
