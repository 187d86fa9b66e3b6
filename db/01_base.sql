-- Base schema and reference data: shops, users, settings, UI texts, shared code lists, flow log.
SET NAMES utf8mb4;
SET FOREIGN_KEY_CHECKS = 0;
DROP VIEW IF EXISTS viewLogFlussi;
DROP TABLE IF EXISTS LogFlussi, LogFlussiTipi, UtentiPuntiVendita, Utenti, Configurazioni, InfoComuni, LocStrings, PuntiVendita;
SET FOREIGN_KEY_CHECKS = 1;

CREATE TABLE PuntiVendita (IDPV INT AUTO_INCREMENT PRIMARY KEY, Codice VARCHAR(20) NOT NULL, Descrizione VARCHAR(100) NOT NULL);
INSERT INTO PuntiVendita VALUES (1, 'PV01', 'Milano Centro'), (2, 'PV02', 'Roma Termini'), (3, 'PV03', 'Torino Lingotto'), (4, 'PV04', 'Napoli Vomero');

-- Users: UtentiPuntiVendita lists the shops a user may see; a user without rows sees every shop.
CREATE TABLE Utenti (ID INT AUTO_INCREMENT PRIMARY KEY, UserName VARCHAR(50) NOT NULL UNIQUE, Password VARCHAR(50) NOT NULL, CodLingua INT NOT NULL);
CREATE TABLE UtentiPuntiVendita (IDUtente INT NOT NULL, IDPV INT NOT NULL, PRIMARY KEY (IDUtente, IDPV));
INSERT INTO Utenti VALUES (1, 'admin', 'admin', 1), (2, 'shopuser', 'shop', 2);
INSERT INTO UtentiPuntiVendita VALUES (2, 1), (2, 2);

-- Settings by type (Configurazioni.TipoConf: 1 Web, 2 FidelityCliente, 3 DatiUtenteManagerCronos, 4 LoyaltyConf) and code; values are binary text.
CREATE TABLE Configurazioni (CodTipo INT NOT NULL, Codice INT NOT NULL, Valore VARBINARY(255), Descrizione VARCHAR(100), PRIMARY KEY (CodTipo, Codice));
INSERT INTO Configurazioni VALUES
(1, 1, CAST('NvCronoFid2026' AS BINARY), 'Web: pass phrase of the members'' encrypted IDs (Coding_ID)'),
(2, 2, CAST('0' AS BINARY), 'Member: sex, marital status and education required'),
(2, 3, CAST('0' AS BINARY), 'Member: birth date required'),
(2, 4, CAST('0' AS BINARY), 'Member: at least one phone or e-mail required'),
(2, 5, CAST('0' AS BINARY), 'Member: must be of age'),
(3, 1, CAST('0' AS BINARY), 'Card shop set by the shop group (CodGruppoPV): shop not editable'),
(4, 1, CAST('NvCronoFid2026' AS BINARY), 'Loyalty: pass phrase of the members'' encrypted IDs');

CREATE TABLE InfoComuni (CodTipo INT NOT NULL, Codice INT NOT NULL, CodLingua INT NOT NULL, Descrizione VARCHAR(100) NOT NULL, PRIMARY KEY (CodTipo, Codice, CodLingua));
CREATE TEMPORARY TABLE tmpTesti (CodTipo INT, Codice INT, It VARCHAR(1000), En VARCHAR(1000));
INSERT INTO tmpTesti VALUES
(17, 0, 'Non specificato', 'Not specified'), (17, 1, 'Maschio', 'Male'), (17, 2, 'Femmina', 'Female'),
(18, 0, 'Non specificata', 'Not specified'), (18, 1, 'Dipendente', 'Employee'), (18, 2, 'Lavoratore autonomo', 'Self-employed'),
(18, 3, 'Studente', 'Student'), (18, 4, 'Pensionato', 'Retired'), (18, 5, 'Altro', 'Other'),
(19, 0, 'Non specificato', 'Not specified'), (19, 1, 'Licenza elementare', 'Primary school'), (19, 2, 'Licenza media', 'Middle school'),
(19, 3, 'Diploma', 'High school'), (19, 4, 'Laurea', 'Degree'),
(20, 0, 'Non specificato', 'Not specified'), (20, 1, 'Celibe/Nubile', 'Single'), (20, 2, 'Coniugato/a', 'Married'),
(20, 3, 'Divorziato/a', 'Divorced'), (20, 4, 'Vedovo/a', 'Widowed'),
(21, 0, 'Non specificato', 'Not specified'), (21, 1, 'Sig.', 'Mr'), (21, 2, 'Sig.ra', 'Mrs'), (21, 3, 'Dott.', 'Dr'),
(22, 0, 'Non attiva', 'Inactive'), (22, 1, 'Attiva', 'Active'), (22, 2, 'Bloccata', 'Blocked'), (22, 3, 'Sostituita', 'Replaced'), (22, 4, 'Annullata', 'Cancelled');
INSERT INTO InfoComuni SELECT CodTipo, Codice, 1, It FROM tmpTesti;
INSERT INTO InfoComuni SELECT CodTipo, Codice, 2, En FROM tmpTesti;
DELETE FROM tmpTesti;

-- UI texts by code and language (1 Italian, 2 English); Larghezza is the message window's width in pixels.
CREATE TABLE LocStrings (Codice INT NOT NULL, CodLingua INT NOT NULL, Testo VARCHAR(1000) NOT NULL, Larghezza SMALLINT NOT NULL DEFAULT 200, PRIMARY KEY (Codice, CodLingua));
INSERT INTO tmpTesti (Codice, It, En) VALUES
(10000001, 'Nome utente', 'User name'), (10000002, 'Password', 'Password'), (10000003, 'Conferma', 'Confirm'),
(10000004, 'Codice', 'Code'), (10000005, 'Cognome', 'Surname'), (10000006, 'Nome', 'Name'),
(10000007, 'Data di nascita', 'Date of birth'), (10000008, 'Punto vendita', 'Shop'), (10000009, 'Data ultima spesa', 'Last purchase'),
(10000010, 'Stato', 'State'), (10000011, 'Categoria', 'Category'), (10000012, 'Circuito', 'Circuit'),
(10000013, 'Tessera madre', 'Mother card'), (10000014, 'Filtro', 'Filter'), (10000015, 'Modifica', 'Edit'),
(10000016, 'Sostituisci', 'Replace'), (10000017, 'Punti manuali', 'Manual points'), (10000018, 'Esporta in Excel', 'Export to Excel'),
(10000019, 'Chiudi', 'Close'), (10000020, 'Raccolta', 'Collection'), (10000021, 'Accumulatore', 'Accumulator'),
(10000022, 'Saldo casse', 'Till balance'), (10000023, 'Data prima spesa', 'First purchase'), (10000024, 'Saldo interno', 'Internal balance'),
(10000025, 'Saldo manuale', 'Manual balance'), (10000026, 'Saldo circolarità', 'Shared balance'), (10000027, 'Saldo prenotati', 'Reserved balance'),
(10000028, 'Saldo utilizzati', 'Used balance'), (10000029, 'Saldo totale', 'Total balance'), (10000030, 'Tessere fidelity', 'Loyalty cards'),
(10000031, 'Codice tessera', 'Card code'), (10000032, 'Applica', 'Apply'), (10000033, 'Pulisci', 'Clear'),
(10000034, 'Data creazione', 'Created on'), (10000035, 'Data emissione', 'Issued on'), (10000036, 'Data scadenza', 'Expires on'),
(10000037, 'Salva', 'Save'), (10000038, 'Codice vecchia tessera', 'Old card code'), (10000039, 'Codice nuova tessera', 'New card code'),
(10000040, 'Prima spesa', 'First purchase'), (10000041, 'Ultima spesa', 'Last purchase'), (10000042, 'Punti', 'Points'),
(10000043, 'CAP', 'Postcode'), (10000044, 'Città', 'City'), (10000045, 'Titolo', 'Title'),
(10000046, 'Clienti fidelity', 'Loyalty members'), (10000047, 'Nuovo', 'New'), (10000048, 'Elimina', 'Delete'),
(10000049, 'Sesso', 'Sex'), (10000050, 'Stato civile', 'Marital status'), (10000051, 'Istruzione', 'Education'),
(10000052, 'Professione', 'Profession'), (10000053, 'Telefono', 'Phone'), (10000054, 'Cellulare', 'Mobile'),
(10000055, 'E-mail', 'E-mail'), (10000056, 'Residenza', 'Residence'), (10000057, 'Nascita', 'Birth'),
(10000058, 'Città', 'City'), (10000059, 'Provincia', 'County'), (10000060, 'CAP', 'Postcode'),
(10000061, 'Indirizzo', 'Address'), (10000062, 'Data', 'Date'), (10000063, 'Note', 'Notes'),
(10000064, 'Associa tessera', 'Link card'), (10000065, 'Dissocia tessere', 'Unlink cards'), (10000066, 'Cliente fidelity', 'Loyalty member'),
(10000067, 'Tessera fidelity', 'Loyalty card'), (10000068, 'Sostituzione tessera', 'Card replacement'), (10000069, 'Sì', 'Yes'),
(10000070, 'No', 'No'), (10000071, 'Descrizione', 'Description'), (10000072, 'Data inizio', 'Start date'),
(10000073, 'Data fine', 'End date'), (10000074, '< Indietro', '< Back'), (10000075, 'Avanti >', 'Next >'),
(10000076, 'Estratto conto tessera', 'Card statement'), (10000077, 'Crescita e flessione clienti', 'Members'' growth and decline'), (10000078, 'Tessere attive nel periodo', 'Active cards in a period'),
(10000079, 'Dal', 'From'), (10000080, 'Al', 'To'), (10000081, 'Report', 'Reports'),
(10000082, 'Nessuna tessera associata al cliente.', 'No card is linked to this member.'), (10000083, 'Consensi', 'Consents'), (10000084, 'Tessere', 'Cards'),
(10000085, 'Clienti', 'Members'),
(20000001, 'Nome utente o password non validi.', 'Invalid user name or password.'),
(20000002, 'Attendere prego...', 'Please wait...'),
(20000003, 'Selezionare la tessera da modificare.', 'Select the card to edit.'),
(20000004, 'Dati salvati correttamente.', 'Data saved.'),
(20000005, 'La tessera {0} è stata sostituita\ndalla tessera {1}.', 'Card {0} has been replaced\nby card {1}.'),
(20000006, 'Errore: operazione non eseguita.', 'Error: the operation was not carried out.'),
(20000007, 'Questa tessera non può essere sostituita.', 'This card cannot be replaced.'),
(20000008, 'Superato il numero massimo di sostituzioni.', 'The card has been replaced too many times.'),
(20000009, 'La tessera è bloccata e non può essere sostituita.', 'The card is blocked and cannot be replaced.'),
(20000010, 'Tessera {0} non trovata.', 'Card {0} not found.'),
(20000011, 'La vecchia tessera non è valida.', 'The old card is not valid.'),
(20000012, 'La nuova tessera non è attiva.', 'The new card is not active.'),
(20000013, 'La nuova tessera ha ancora saldi validi.', 'The new card still has valid balances.'),
(20000014, 'La nuova tessera è già assegnata a un cliente.', 'The new card already belongs to a member.'),
(20000015, 'Inserire il codice della tessera.', 'Enter the card code.'),
(20000016, 'La tessera non è attiva.', 'The card is not active.'),
(20000017, 'Punti assegnati correttamente.', 'Points assigned.'),
(20000018, 'Tessera non trovata.', 'Card not found.'),
(20000019, 'Accumulatore scaduto: la raccolta è terminata.', 'Accumulator expired: its collection has ended.'),
(20000020, 'I punti non possono essere negativi.', 'Points cannot be negative.'),
(20000021, 'Indicare il sesso del cliente.', 'Enter the member''s sex.'),
(20000022, 'Data di nascita mancante o non valida.', 'Date of birth missing or not valid.'),
(20000023, 'Controllare nome, cognome e stato civile.', 'Check name, surname and marital status.'),
(20000024, 'Indicare almeno un telefono o un indirizzo e-mail.', 'Enter at least one phone number or e-mail address.'),
(20000025, 'Selezionare il cliente da modificare.', 'Select the member to edit.'),
(20000026, 'Selezionare una raccolta.', 'Select a collection.'),
(20000027, 'Nessuna tessera ha questo codice.', 'No card has this code.'),
(20000028, 'La tessera {0} è già associata\na questo cliente.', 'Card {0} is already linked\nto this member.'),
(20000029, 'La tessera {0} è già associata\nal cliente {1} {2}.', 'Card {0} is already linked\nto member {1} {2}.'),
(20000030, 'Selezionare le tessere da dissociare.', 'Select the cards to unlink.'),
(20000031, 'Dissociare le tessere selezionate\ndal cliente?', 'Unlink the selected cards\nfrom the member?'),
(20000032, 'Selezionare il cliente da eliminare.', 'Select the member to delete.'),
(20000033, 'Eliminare il cliente selezionato?\nL''operazione non può essere annullata.', 'Delete the selected member?\nThis cannot be undone.'),
(20000034, 'Inserire il codice della tessera per l''estratto conto.', 'Enter the code of the card for the statement.'),
(20000035, 'Selezionare la raccolta fidelity.', 'Select the loyalty collection.'),
(20000036, 'Selezionare i punti vendita del report.', 'Select the shops of the report.'),
(20000037, 'Indicare i due periodi da confrontare.', 'Enter the two periods to compare.'),
(20000038, 'Selezionare almeno un punto vendita.', 'Select at least one shop.'),
(20000039, 'Periodo non valido: la data iniziale\ndeve precedere quella finale.', 'Invalid period: the start date\nmust come before the end date.'),
(20000040, 'Indicare il periodo del report.', 'Enter the period of the report.'),
(20000041, 'Indicare l''intervallo di valori.', 'Enter the range of values.'),
(20000042, 'Intervallo non valido: il valore iniziale\ndeve essere minore di quello finale.', 'Invalid range: the start value\nmust be lower than the end value.'),
(20000043, 'Indirizzo e-mail non valido.', 'Invalid e-mail address.'),
(20000044, 'Indicare il livello di istruzione.', 'Enter the education level.'),
(20000045, 'Il cliente deve essere maggiorenne.', 'The member must be 18 or over.'),
(20000046, 'Numero di telefono non valido.', 'Invalid phone number.');
INSERT INTO LocStrings (Codice, CodLingua, Testo) SELECT Codice, 1, It FROM tmpTesti;
INSERT INTO LocStrings (Codice, CodLingua, Testo) SELECT Codice, 2, En FROM tmpTesti;
DROP TEMPORARY TABLE tmpTesti;
-- About 7 px per character of the longest line (texts have at most two), more where placeholders are filled, at least 200.
UPDATE LocStrings SET Larghezza = GREATEST(200, 7 * GREATEST(CHAR_LENGTH(SUBSTRING_INDEX(Testo, '\n', 1)), CHAR_LENGTH(SUBSTRING_INDEX(Testo, '\n', -1))) + IF(Testo LIKE '%{%', 70, 0));

-- Flow log: types of TPPosConfigurazioni.LogFlussi.Tipo (1-5 errors, 6-7 VPN flow cancellations) and the rows the page lists.
CREATE TABLE LogFlussiTipi (CodTipo INT PRIMARY KEY, Descrizione VARCHAR(100) NOT NULL);
INSERT INTO LogFlussiTipi VALUES (1, 'Errore importazione'), (2, 'Errore esportazione'), (3, 'Errore ripristino backup PC'), (4, 'Errore backup PC'),
(5, 'Storico prezzi: articoli scartati'), (6, 'Cancellazione flusso da VPN da fare'), (7, 'Cancellazione flusso da VPN in corso');
CREATE TABLE LogFlussi (IDLogFlusso INT AUTO_INCREMENT PRIMARY KEY, CodTipo INT NOT NULL, IDPV INT NOT NULL, DataFlusso DATETIME NOT NULL, Data DATETIME NOT NULL);
-- 42 rows, 6 of each type over the four shops from 2025-09-18 to 2026-01-20; every fifth flow date is unknown (1900-01-01).
INSERT INTO LogFlussi (CodTipo, IDPV, DataFlusso, Data)
SELECT 1 + seq MOD 7, 1 + seq MOD 4, IF(seq MOD 5 = 0, '1900-01-01', d - INTERVAL 90 MINUTE), d
FROM (SELECT seq, TIMESTAMP('2025-09-15 08:00:00') + INTERVAL 3 * seq DAY + INTERVAL 37 * seq MINUTE AS d FROM seq_1_to_42) s;
CREATE VIEW viewLogFlussi AS
SELECT l.IDLogFlusso, l.CodTipo, l.IDPV, p.Codice AS CodPV, p.Descrizione AS DescrPV, t.Descrizione AS DescrTipo, l.DataFlusso, l.Data
FROM LogFlussi l JOIN PuntiVendita p ON p.IDPV = l.IDPV JOIN LogFlussiTipi t ON t.CodTipo = l.CodTipo;
