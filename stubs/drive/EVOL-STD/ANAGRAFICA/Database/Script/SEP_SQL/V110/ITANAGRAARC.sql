UPDATE A001DatiAnagrafica SET A001_CodFis = UPPER(A001_CodFis);
