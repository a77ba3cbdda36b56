-- Sample database of the fatturazione program, made-up rows: sqlite3 fatturazione.db < fatturazione.sql
CREATE TABLE SEZIONALI (CodiceAz INTEGER, CodiceSezionale INTEGER, SIGLA TEXT, TIPO TEXT);
INSERT INTO SEZIONALI VALUES (1, 1, 'F', 'Fatture elettroniche'), (1, 2, NULL, 'Fatture cartacee');
