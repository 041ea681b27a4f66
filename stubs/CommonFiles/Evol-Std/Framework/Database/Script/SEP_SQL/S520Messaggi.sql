-- Framework, database TAB: messaggi
CREATE TABLE S520Messaggi (PK_NumMessaggio INT NOT NULL PRIMARY KEY, S520_Testo VARCHAR(255) NOT NULL);
GO
INSERT INTO S520Messaggi (PK_NumMessaggio, S520_Testo) VALUES (1, 'Operazione completata');
