INSERT INTO B001Comuni (PK_CodCatastale, B001_Descrizione) VALUES ('L219', 'TORINO');
