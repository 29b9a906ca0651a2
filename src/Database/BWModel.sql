-- BWModel: the tables and views that BWDashboard reads and writes.
CREATE TABLE Anagrafica_Aree (Codice_Area varchar(10) NOT NULL PRIMARY KEY, Descrizi varchar(50))
GO
CREATE TABLE Anagrafica_Corsi (Codice_Corso varchar(10) NOT NULL PRIMARY KEY, Descrizione varchar(50), Codice_Area varchar(10))
GO
CREATE TABLE Orario_Istruttori_Corsi (ID int NOT NULL PRIMARY KEY, Codice_Corso varchar(10), GiornoSettimana int, DaOre datetime, AOre datetime, MaxClienti int, DaData datetime, AData datetime)
GO
CREATE TABLE Presenze (ID_Presenza int NOT NULL PRIMARY KEY, Data_Presenza datetime, Ora_Presenza datetime)
GO
CREATE TABLE Presenze_Strutture (ID_Presenza int, Codice_Struttura varchar(10))
GO
CREATE TABLE Anagrafica_Fasce_Orarie (Cd_Fascia int NOT NULL PRIMARY KEY, Descrizione varchar(50), Da_Ore datetime, A_Ore datetime)
GO
CREATE TABLE Incassi (ID_Incasso int NOT NULL PRIMARY KEY, Data_Incasso datetime, Importo decimal(18,2))
GO
CREATE TABLE wCab_Settimana (ID int NOT NULL PRIMARY KEY, GiornoSet varchar(20))
GO
INSERT INTO wCab_Settimana (ID, GiornoSet) VALUES (1, 'Lunedi'), (2, 'Martedi'), (3, 'Mercoledi'), (4, 'Giovedi'), (5, 'Venerdi'), (6, 'Sabato'), (7, 'Domenica')
GO
CREATE TABLE wTmp_Scamper (WDay int, Uti1 int, Uti3 varchar(50), Cd_FasciaO int, Codice_Consulente varchar(10), Tipo int)
GO
CREATE VIEW wTmp_Scamper_SQL AS SELECT * FROM wTmp_Scamper
GO
CREATE TABLE wTmp_AnalisiGMX (GX int, ID_Corso int, Codice_Corso varchar(10), DescrAttivita varchar(50), DataRif datetime, GiornoSettimana int, DaOre datetime, AOre datetime, MaxClienti int, Mese int, Anno int, Presenze_Clienti_Corsi int DEFAULT 0)
GO
CREATE VIEW wTmp_AnalisiGMX_SQL AS SELECT * FROM wTmp_AnalisiGMX
GO
