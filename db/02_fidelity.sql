-- Loyalty (Fidelity) schema and sample data. Runs after 01_base.sql (PuntiVendita, InfoComuni).
-- TesseraFidelity.IDClienteFid holds the member's ID encrypted with the pass phrase (ENCRYPTBYPASSPHRASE).
SET NAMES utf8mb4;
DROP VIEW IF EXISTS viewTesseraFidelity, viewClienteFidelity, viewClienteFidConsenso, viewAccumulatoreFidelity_Saldo;
DROP TABLE IF EXISTS MovimentoFid, AccumulatoreFidelity_Saldo, ClienteFidConsenso, ConsensoFid, TesseraFidelity, ClienteFidelity, AccumulatoreFidelity, RaccoltaFid, CircuitoTessFid, CategoriaTessFid;
DROP FUNCTION IF EXISTS ENCRYPTBYPASSPHRASE;
DROP FUNCTION IF EXISTS DECRYPTBYPASSPHRASE;

-- SQL Server's functions of the same name, over AES.
CREATE FUNCTION ENCRYPTBYPASSPHRASE(pass VARCHAR(128), txt VARCHAR(4000)) RETURNS VARBINARY(4016) DETERMINISTIC RETURN AES_ENCRYPT(txt, pass);
CREATE FUNCTION DECRYPTBYPASSPHRASE(pass VARCHAR(128), val VARBINARY(4016)) RETURNS VARBINARY(4016) DETERMINISTIC RETURN AES_DECRYPT(val, pass);

-- FLSostituibile 0: the category's cards cannot be replaced; MaxSostituzioni: replacements allowed along a chain of cards.
CREATE TABLE CategoriaTessFid (IDCategoriaTessFid INT AUTO_INCREMENT PRIMARY KEY, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL,
  FLSostituibile TINYINT(1) NOT NULL DEFAULT 1, MaxSostituzioni INT NOT NULL DEFAULT 3);
CREATE TABLE CircuitoTessFid (IDCircuitoTessFid INT AUTO_INCREMENT PRIMARY KEY, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL);
CREATE TABLE RaccoltaFid (IDRaccoltaFid INT AUTO_INCREMENT PRIMARY KEY, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL,
  DataInizio DATE NOT NULL, DataFine DATE NOT NULL, FullDescr VARCHAR(130) AS (CONCAT(Codice, ' - ', Descrizione)) VIRTUAL);
CREATE TABLE AccumulatoreFidelity (IDAccumulatoreFid INT AUTO_INCREMENT PRIMARY KEY, IDRaccoltaFid INT NOT NULL, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL);
CREATE TABLE ClienteFidelity (IDClienteFid INT AUTO_INCREMENT PRIMARY KEY, IDPV INT NULL, CodTitolo SMALLINT NOT NULL DEFAULT 0,
  Nome VARCHAR(50) NOT NULL, Cognome VARCHAR(50) NOT NULL, CodSesso SMALLINT NOT NULL DEFAULT 0, CodStatoCivile SMALLINT NOT NULL DEFAULT 0,
  CodLivelloIstruzione SMALLINT NOT NULL DEFAULT 0, CodProfessione SMALLINT NOT NULL DEFAULT 0, Telefono1 VARCHAR(30), Telefono2 VARCHAR(30),
  TelMobile VARCHAR(30), IndirizzoEMail VARCHAR(100), Indirizzo VARCHAR(100), Citta VARCHAR(50), Prov VARCHAR(5), CAP VARCHAR(10),
  DataNascita DATE NOT NULL DEFAULT '1900-01-01', CittaNascita VARCHAR(50), Nota VARCHAR(500));
-- Stato: 0 Non attiva, 1 Attiva, 2 Bloccata, 3 Sostituita, 4 Annullata (InfoComuni 22). IDTessFidMadre: the card this one replaced.
CREATE TABLE TesseraFidelity (IDTessFid INT AUTO_INCREMENT PRIMARY KEY, Codice VARCHAR(30) NOT NULL UNIQUE, IDClienteFid VARBINARY(64) NULL,
  IDCategoriaTessFid INT NOT NULL, IDCircuitoTessFid INT NOT NULL, IDPV INT NULL, Stato SMALLINT NOT NULL DEFAULT 0,
  NumSostituzioni INT NOT NULL DEFAULT 0, IDTessFidMadre INT NULL, DataCreazione DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  DataEmissione DATETIME NOT NULL DEFAULT '1900-01-01', DataScadenza DATETIME NOT NULL DEFAULT '1900-01-01',
  DataPrimaSpesa DATETIME NOT NULL DEFAULT '1900-01-01', DataUltimaSpesa DATETIME NOT NULL DEFAULT '1900-01-01', FLModificato TINYINT(1) NOT NULL DEFAULT 0);
CREATE TABLE ConsensoFid (IDConsensoFid INT AUTO_INCREMENT PRIMARY KEY, Descrizione VARCHAR(100) NOT NULL);
CREATE TABLE ClienteFidConsenso (IDClienteFid INT NOT NULL, IDConsensoFid INT NOT NULL, FLConsenso TINYINT(1) NOT NULL, Data DATE NULL, PRIMARY KEY (IDClienteFid, IDConsensoFid));
-- A card's balance on an accumulator; SaldoTotaleTessera (view) = interno + manuale + circolarita - prenotati - utilizzati.
CREATE TABLE AccumulatoreFidelity_Saldo (IDSaldoAccumulatoreTessFid INT AUTO_INCREMENT PRIMARY KEY, IDTessFid INT NOT NULL, IDAccumulatoreFid INT NOT NULL,
  FLSaldoCasse TINYINT(1) NOT NULL DEFAULT 0, DataPrimaSpesa DATETIME NOT NULL DEFAULT '1900-01-01', DataUltimaSpesa DATETIME NOT NULL DEFAULT '1900-01-01',
  SaldoInternoTotale INT NOT NULL DEFAULT 0, SaldoManualeTotale INT NOT NULL DEFAULT 0, SaldoCircolaritaTotale INT NOT NULL DEFAULT 0,
  SaldoPrenotatiTotale INT NOT NULL DEFAULT 0, SaldoUtilizzatiTotale INT NOT NULL DEFAULT 0, UNIQUE KEY (IDTessFid, IDAccumulatoreFid));
-- Card movements: CodTipoMov 1 purchase (Importo spent, Punti earned), 2 manual points.
CREATE TABLE MovimentoFid (IDMovimentoFid INT AUTO_INCREMENT PRIMARY KEY, IDTessFid INT NOT NULL, IDAccumulatoreFid INT NOT NULL, IDPV INT NULL,
  Data DATETIME NOT NULL, CodTipoMov SMALLINT NOT NULL, Importo DECIMAL(12,2) NOT NULL DEFAULT 0, Punti INT NOT NULL DEFAULT 0, Nota VARCHAR(255),
  KEY (IDTessFid, Data));

-- Members; Codice is the member code, descriptions are the Italian ones.
CREATE VIEW viewClienteFidelity AS
SELECT c.*, CONCAT('CF', LPAD(c.IDClienteFid, 6, '0')) AS Codice, COALESCE(ti.Descrizione, '') AS DescrTitolo, COALESCE(se.Descrizione, '') AS DescrSesso
FROM ClienteFidelity c
LEFT JOIN InfoComuni ti ON ti.CodTipo = 21 AND ti.Codice = c.CodTitolo AND ti.CodLingua = 1
LEFT JOIN InfoComuni se ON se.CodTipo = 17 AND se.Codice = c.CodSesso AND se.CodLingua = 1;

-- Cards with their descriptions; the member's encrypted ID is IDClienteFidCrypt (TessereFid joins the member through it).
CREATE VIEW viewTesseraFidelity AS
SELECT t.IDTessFid, t.Codice, t.IDClienteFid AS IDClienteFidCrypt, t.IDCategoriaTessFid, t.IDCategoriaTessFid AS CodCatTessFid, ca.Descrizione AS DescrCatTessFid,
  t.IDCircuitoTessFid, t.IDCircuitoTessFid AS CodCircuitoTessFid, ci.Descrizione AS DescrCircuitoTessFid, t.IDPV,
  COALESCE(CONCAT(pv.Codice, ' - ', pv.Descrizione), '') AS FullDescrPV, t.Stato, COALESCE(st.Descrizione, '') AS DescrStatoTessFid,
  t.NumSostituzioni, t.IDTessFidMadre, COALESCE(m.Codice, '') AS CodTessFidMadre, t.DataCreazione, t.DataEmissione, t.DataScadenza,
  t.DataPrimaSpesa, t.DataUltimaSpesa, t.FLModificato
FROM TesseraFidelity t
LEFT JOIN CategoriaTessFid ca ON ca.IDCategoriaTessFid = t.IDCategoriaTessFid
LEFT JOIN CircuitoTessFid ci ON ci.IDCircuitoTessFid = t.IDCircuitoTessFid
LEFT JOIN PuntiVendita pv ON pv.IDPV = t.IDPV
LEFT JOIN InfoComuni st ON st.CodTipo = 22 AND st.Codice = t.Stato AND st.CodLingua = 1
LEFT JOIN TesseraFidelity m ON m.IDTessFid = t.IDTessFidMadre;

-- One row per member and consent type, whether or not the member has given it (FLConsenso NULL then).
CREATE VIEW viewClienteFidConsenso AS
SELECT c.IDClienteFid, k.IDConsensoFid, k.Descrizione, x.FLConsenso, x.Data
FROM ClienteFidelity c CROSS JOIN ConsensoFid k
LEFT JOIN ClienteFidConsenso x ON x.IDClienteFid = c.IDClienteFid AND x.IDConsensoFid = k.IDConsensoFid;

CREATE VIEW viewAccumulatoreFidelity_Saldo AS
SELECT s.*, a.IDRaccoltaFid, r.Descrizione AS DescrRaccoltaFid, a.Descrizione AS DescrAccumulatoreFid,
  s.SaldoInternoTotale + s.SaldoManualeTotale + s.SaldoCircolaritaTotale - s.SaldoPrenotatiTotale - s.SaldoUtilizzatiTotale AS SaldoTotaleTessera
FROM AccumulatoreFidelity_Saldo s
JOIN AccumulatoreFidelity a ON a.IDAccumulatoreFid = s.IDAccumulatoreFid
JOIN RaccoltaFid r ON r.IDRaccoltaFid = a.IDRaccoltaFid;

-- Sample data
INSERT INTO CategoriaTessFid VALUES (1, 'STD', 'Standard', 1, 3), (2, 'GOLD', 'Gold', 1, 1), (3, 'STAFF', 'Dipendenti', 0, 0);
INSERT INTO CircuitoTessFid VALUES (1, 'CRONO', 'Circuito Crono'), (2, 'PARTNER', 'Circuito Partner');
INSERT INTO RaccoltaFid (IDRaccoltaFid, Codice, Descrizione, DataInizio, DataFine) VALUES
(1, 'R2025', 'Raccolta punti 2025', '2025-01-01', '2025-12-31'),
(2, 'R2026', 'Raccolta punti 2026-2027', '2026-01-01', '2027-12-31'),
(3, 'NAT26', 'Natale 2026', '2026-11-01', '2027-01-31');
INSERT INTO AccumulatoreFidelity VALUES (1, 1, 'PT25', 'Punti 2025'), (2, 1, 'BO25', 'Bonus 2025'), (3, 2, 'PT26', 'Punti 2026'),
(4, 2, 'BO26', 'Bonus 2026'), (5, 3, 'NAT26', 'Punti Natale');
INSERT INTO ConsensoFid VALUES (1, 'Privacy'), (2, 'Marketing'), (3, 'Profilazione');

INSERT INTO ClienteFidelity (IDClienteFid, CodTitolo, Nome, Cognome, CodSesso, CodStatoCivile, CodLivelloIstruzione, CodProfessione, Telefono1, TelMobile, IndirizzoEMail, Indirizzo, Citta, Prov, CAP, DataNascita, CittaNascita) VALUES
(1, 1, 'Mario', 'Rossi', 1, 2, 3, 1, '02 1234567', '333 1111111', 'mario.rossi@example.com', 'Via Roma 1', 'Milano', 'MI', '20121', '1975-03-12', 'Milano'),
(2, 2, 'Laura', 'Bianchi', 2, 1, 4, 2, '06 2345678', '333 2222222', 'laura.bianchi@example.com', 'Via Nazionale 10', 'Roma', 'RM', '00184', '1988-07-04', 'Roma'),
(3, 1, 'Giuseppe', 'Verdi', 1, 2, 2, 4, NULL, '333 3333333', NULL, 'Corso Francia 5', 'Torino', 'TO', '10138', '1950-10-10', 'Busseto'),
(4, 2, 'Anna', 'Esposito', 2, 2, 3, 1, '081 4567890', NULL, 'anna.esposito@example.com', 'Via Scarlatti 20', 'Napoli', 'NA', '80129', '1982-01-25', 'Napoli'),
(5, 1, 'Luca', 'Ferrari', 1, 1, 4, 2, NULL, '333 5555555', 'luca.ferrari@example.com', 'Via Dante 3', 'Milano', 'MI', '20123', '1990-05-30', 'Monza'),
(6, 2, 'Giulia', 'Russo', 2, 1, 3, 3, NULL, '333 6666666', 'giulia.russo@example.com', 'Via Cavour 7', 'Roma', 'RM', '00184', '2001-09-15', 'Roma'),
(7, 3, 'Marco', 'Romano', 1, 2, 4, 1, '011 7777777', NULL, 'marco.romano@example.com', 'Via Po 12', 'Torino', 'TO', '10124', '1968-12-01', 'Asti'),
(8, 2, 'Francesca', 'Colombo', 2, 3, 3, 5, NULL, '333 8888888', NULL, 'Via Toledo 100', 'Napoli', 'NA', '80134', '1979-04-18', 'Caserta'),
(9, 1, 'Alessandro', 'Ricci', 1, 2, 2, 1, '02 9999999', '333 9999999', 'a.ricci@example.com', 'Viale Monza 44', 'Milano', 'MI', '20127', '1985-08-08', 'Milano'),
(10, 2, 'Chiara', 'Marino', 2, 1, 4, 3, NULL, '334 1010101', 'chiara.marino@example.com', 'Via Appia 150', 'Roma', 'RM', '00179', '2003-02-14', 'Latina'),
(11, 1, 'Davide', 'Greco', 1, 2, 3, 2, NULL, '334 1111111', 'davide.greco@example.com', 'Via Nizza 30', 'Torino', 'TO', '10125', '1972-06-21', 'Cuneo'),
(12, 2, 'Sara', 'Bruno', 2, 2, 3, 1, '081 1212121', NULL, 'sara.bruno@example.com', 'Via Chiaia 8', 'Napoli', 'NA', '80121', '1991-11-11', 'Napoli'),
(13, 1, 'Paolo', 'Gallo', 1, 4, 1, 4, '02 1313131', NULL, NULL, 'Via Torino 2', 'Milano', 'MI', '20123', '1945-03-03', 'Pavia'),
(14, 2, 'Elena', 'Conti', 2, 2, 4, 2, NULL, '334 1414141', 'elena.conti@example.com', 'Via Veneto 14', 'Roma', 'RM', '00187', '1983-10-05', 'Viterbo'),
(15, 1, 'Stefano', 'De Luca', 1, 1, 3, 1, NULL, '334 1515151', 'stefano.deluca@example.com', 'Via Garibaldi 15', 'Torino', 'TO', '10122', '1994-07-19', 'Torino'),
(16, 2, 'Martina', 'Mancini', 2, 1, 4, 3, NULL, '334 1616161', 'martina.mancini@example.com', 'Via Caracciolo 16', 'Napoli', 'NA', '80122', '2002-12-24', 'Salerno'),
(17, 0, 'Andrea', 'Costa', 0, 0, 0, 0, NULL, '334 1717171', NULL, NULL, 'Milano', 'MI', NULL, '1900-01-01', NULL),
(18, 2, 'Valentina', 'Giordano', 2, 2, 3, 1, '06 1818181', NULL, 'valentina.giordano@example.com', 'Via Tuscolana 18', 'Roma', 'RM', '00181', '1987-02-02', 'Roma'),
(19, 1, 'Roberto', 'Rizzo', 1, 2, 2, 5, NULL, '334 1919191', NULL, 'Via Roma 19', 'Torino', 'TO', '10121', '1960-09-09', 'Biella'),
(20, 2, 'Silvia', 'Lombardi', 2, 3, 4, 2, NULL, '334 2020202', 'silvia.lombardi@example.com', 'Via Foria 20', 'Napoli', 'NA', '80137', '1976-05-05', 'Napoli'),
(21, 1, 'Matteo', 'Moretti', 1, 1, 3, 3, NULL, '334 2121212', 'matteo.moretti@example.com', 'Corso Buenos Aires 21', 'Milano', 'MI', '20124', '1999-04-01', 'Lodi'),
(22, 2, 'Federica', 'Barbieri', 2, 2, 3, 1, '06 2222222', NULL, 'federica.barbieri@example.com', 'Via Ostiense 22', 'Roma', 'RM', '00154', '1984-08-22', 'Rieti'),
(23, 1, 'Simone', 'Fontana', 1, 2, 4, 2, NULL, '334 2323232', 'simone.fontana@example.com', 'Via Cernaia 23', 'Torino', 'TO', '10122', '1970-01-30', 'Novara'),
(24, 2, 'Alessia', 'Santoro', 2, 1, 3, 3, NULL, '334 2424242', 'alessia.santoro@example.com', 'Via Posillipo 24', 'Napoli', 'NA', '80123', '2000-06-06', 'Napoli');
-- Member i belongs to shop ((i-1) mod 4) + 1: shops 1-2 are seen by the restricted user, shops 3-4 are not.
UPDATE ClienteFidelity SET IDPV = (IDClienteFid - 1) % 4 + 1;

-- Cards 1-24: A0000001..A0000024 of members 1-24 at the member's shop (every 4th Gold, every 3rd on the partner circuit).
INSERT INTO TesseraFidelity (IDTessFid, Codice, IDClienteFid, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato, DataCreazione, DataEmissione, DataScadenza)
SELECT seq, CONCAT('A', LPAD(seq, 7, '0')), ENCRYPTBYPASSPHRASE('NvCronoFid2026', seq), IF(seq % 4 = 0, 2, 1), IF(seq % 3 = 0, 2, 1), (seq - 1) % 4 + 1, 1,
  '2025-01-02', '2025-01-10' + INTERVAL seq DAY, '2028-12-31' FROM seq_1_to_24;
-- A0000005 blocked, A0000006 cancelled, A0000010 inactive; A0000007 replaced on 2026-05-02 by B0000007 (member 7).
UPDATE TesseraFidelity SET Stato = 2 WHERE IDTessFid = 5;
UPDATE TesseraFidelity SET Stato = 4 WHERE IDTessFid = 6;
UPDATE TesseraFidelity SET Stato = 0 WHERE IDTessFid = 10;
UPDATE TesseraFidelity SET Stato = 3, IDClienteFid = NULL WHERE IDTessFid = 7;
INSERT INTO TesseraFidelity (IDTessFid, Codice, IDClienteFid, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato, NumSostituzioni, IDTessFidMadre, DataCreazione, DataEmissione, DataScadenza) VALUES
(25, 'B0000007', ENCRYPTBYPASSPHRASE('NvCronoFid2026', 7), 1, 1, 3, 1, 1, 7, '2025-01-02', '2026-05-02', '2028-12-31'),
(26, 'S0000001', ENCRYPTBYPASSPHRASE('NvCronoFid2026', 9), 3, 1, 1, 1, 0, NULL, '2025-01-02', '2025-03-01', '2028-12-31');
-- Free cards (no member): F0000001-F0000004 active (F0000004 has an anonymous purchase), F0000005-F0000006 inactive.
INSERT INTO TesseraFidelity (IDTessFid, Codice, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato, DataCreazione)
SELECT 26 + seq, CONCAT('F', LPAD(seq, 7, '0')), 1, 1, (seq - 1) % 4 + 1, IF(seq > 4, 0, 1), '2025-06-01' FROM seq_1_to_6;

INSERT INTO ClienteFidConsenso
SELECT c.seq, k.seq, IF(k.seq = 1, 1, c.seq % 2), '2025-01-10' + INTERVAL c.seq DAY FROM seq_1_to_10 c, seq_1_to_2 k;

-- Purchases: 2025 on "Punti 2025" (4 per card), 2026 on "Punti 2026" (6 per card; even cards spend more later in the year,
-- odd ones less), Christmas on "Punti Natale"; one point per euro.
INSERT INTO MovimentoFid (IDTessFid, IDAccumulatoreFid, IDPV, Data, CodTipoMov, Importo, Punti)
SELECT c.seq, 1, (c.seq - 1) % 4 + 1, '2025-02-01 10:00' + INTERVAL (k.seq * 70 + c.seq) DAY + INTERVAL c.seq HOUR, 1, 20 + (c.seq * 37 + k.seq * 53) % 80 + 0.5, 0
FROM seq_1_to_24 c, seq_1_to_4 k;
INSERT INTO MovimentoFid (IDTessFid, IDAccumulatoreFid, IDPV, Data, CodTipoMov, Importo, Punti)
SELECT c.seq, 3, (c.seq - 1) % 4 + 1, '2026-01-05 09:30' + INTERVAL (k.seq * 50 + c.seq) DAY + INTERVAL c.seq HOUR, 1,
  10 + (c.seq * 29 + k.seq * 41) % 60 + 15 * IF(c.seq % 2 = 0, k.seq, 7 - k.seq) + 0.9, 0
FROM seq_1_to_26 c, seq_1_to_6 k WHERE c.seq NOT IN (6, 7, 10) AND (c.seq <> 25 OR k.seq > 2);
INSERT INTO MovimentoFid (IDTessFid, IDAccumulatoreFid, IDPV, Data, CodTipoMov, Importo, Punti)
SELECT seq, 5, (seq - 1) % 4 + 1, '2026-11-10 17:00' + INTERVAL seq DAY, 1, 30 + seq * 5.25, 0 FROM seq_1_to_12 WHERE seq NOT IN (5, 6, 7, 10)
UNION ALL SELECT 30, 3, 4, '2026-10-03 12:00', 1, 42.00, 0;
UPDATE MovimentoFid SET Punti = FLOOR(Importo);
INSERT INTO MovimentoFid (IDTessFid, IDAccumulatoreFid, IDPV, Data, CodTipoMov, Punti, Nota) VALUES
(1, 3, 1, '2026-02-01 11:00', 2, 50, 'Bonus benvenuto'), (2, 4, 2, '2026-03-15 16:00', 2, 100, 'Compleanno'),
(3, 2, 3, '2025-06-20 10:00', 2, 20, 'Reclamo'), (4, 4, 4, '2026-09-01 09:00', 2, 30, 'Promo partner');

INSERT INTO AccumulatoreFidelity_Saldo (IDTessFid, IDAccumulatoreFid, FLSaldoCasse, DataPrimaSpesa, DataUltimaSpesa, SaldoInternoTotale, SaldoManualeTotale)
SELECT IDTessFid, IDAccumulatoreFid, IDTessFid % 2, COALESCE(MIN(IF(CodTipoMov = 1, Data, NULL)), '1900-01-01'), COALESCE(MAX(IF(CodTipoMov = 1, Data, NULL)), '1900-01-01'),
  SUM(IF(CodTipoMov = 1, Punti, 0)), SUM(IF(CodTipoMov = 2, Punti, 0))
FROM MovimentoFid GROUP BY IDTessFid, IDAccumulatoreFid;
-- Points spent on prizes; the 2025 balances of A0000007 went to B0000007 on replacement.
UPDATE AccumulatoreFidelity_Saldo SET SaldoUtilizzatiTotale = 150 WHERE SaldoInternoTotale > 300;
UPDATE AccumulatoreFidelity_Saldo SET SaldoPrenotatiTotale = 40 WHERE IDAccumulatoreFid = 3 AND IDTessFid IN (1, 2);
UPDATE AccumulatoreFidelity_Saldo SET IDTessFid = 25 WHERE IDTessFid = 7;
UPDATE TesseraFidelity t JOIN (SELECT IDTessFid, MIN(Data) AS p, MAX(Data) AS u FROM MovimentoFid WHERE CodTipoMov = 1 GROUP BY IDTessFid) m ON m.IDTessFid = t.IDTessFid
SET t.DataPrimaSpesa = m.p, t.DataUltimaSpesa = m.u;
