-- Try data of the SQL Server stand-in: units 1 and 2, five items with barcodes, package barcodes,
-- prices and stock in both units (000104 inactive and not allowed, 000105 changed two days ago), a sixth
-- item sold by weight on scale labels only (000106), three
-- customers (000203 blocked), document and order types with their number
-- counters, an open order with lines, an open receipt with lines, an open stock count and the Konfig row.
INSERT INTO Konfig VALUES (2, '6', 'N', 'Proba Trgovija DOO');
INSERT INTO OrgEd VALUES (1, 'Magacin Centar'), (2, 'Prodavnica Aerodrom');

INSERT INTO Katart VALUES
	('000101', 'Mleko 1L', 'lit', '5310000001018', 'A', 5, 12, 1, 1, 40, 52, 55, 'D', '000201', 'D', '2024-03-01 08:00:00', 'TK-101'),
	('000102', 'Leb beli 500g', 'kom', '5310000001025', 'A', 5, 10, 1, 1, 25, 33, 35, 'D', '000201', 'D', '2024-03-01 08:00:00', NULL),
	('000103', 'Jabolka', 'kg', '5310000001032', 'B', 18, 1, 1, 1, 30.5, 45.75, 49, 'D', '000202', 'D', '2024-03-02 09:30:00', NULL),
	('000104', 'Sok portokal 1L', 'lit', '5310000001049', 'A', 5, 6, 1, 1, 48, 62, 65, 'N', '000201', 'N', '2023-11-20 14:00:00', NULL),
	('000105', 'Kafe mleano 200g', 'kom', '5310000001056', 'B', 18, 20, 1, 0.2, 95, 135, 139, 'D', '000201', 'D',
		datetime('now', 'localtime', '-2 days'), 'TK-105'),
	('000106', 'Sirenje kravjo', 'kg', NULL, 'B', 18, 0, 1, 1, 260, 350, 370, 'D', '000202', 'D', '2024-03-02 09:30:00', NULL);
INSERT INTO Soart VALUES
	(1, '000101', 52, 40, 240, 96, 12), (1, '000102', 33, 25, 100, 60, 10), (1, '000103', 45.75, 30.5, 80.5, 12.25, NULL),
	(2, '000101', 54, 40, 48, 12, 12), (2, '000102', 35, 25, 30, 30, NULL), (1, '000104', 62, 48, 12, 12, NULL),
	(1, '000105', 135, 95, 100, 35, 40), (1, '000106', 350, 260, 40, 12.5, NULL);
INSERT INTO ABarKod VALUES ('5310000001018', '000101'), ('2800000001013', '000101'), ('5310000001025', '000102'), ('5310000001049', '000104'),
	('5310000001056', '000105');
INSERT INTO PakBarKod VALUES ('5310000011017', '000101', 12), ('5310000011024', '000102', 10), ('5310000011055', '000105', 20);

INSERT INTO Komint VALUES
	('000201', 'Mlekara Bitola', 'ul. Partizanska 12', 'Bitola', '7000', '047 200 100', 30, 'D', 'N', 'D', 3),
	('000202', 'Marko Markovski', 'ul. Makedonija 5', 'Skopje', '1000', '070 123 456', 0, 'N', 'D', 'D', 0),
	('000203', 'Market Kumanovo', 'ul. Oktomvriska 9', 'Kumanovo', '1300', '031 411 222', 15, 'N', 'N', 'N', 0);

INSERT INTO TipDok VALUES
	(10, 'Priemnica', 10, '1', 'V', '6600 2200', 'N', '+'),
	(20, 'Ispratnica', 20, '2', 'I', '6600 1200', 'N', '-'),
	(30, 'Megjumagacinski prenos', 30, '3', 'I', '6600', 'N', '-');
INSERT INTO TipNarac VALUES (1, 'Naracka od kupuvac', 20, 'K', 'I', 'N'), (2, 'Naracka do dobavuvac', 10, 'K', 'V', 'N');
INSERT INTO BrDok VALUES (1, 10, 14), (1, 20, 127), (1, 30, 3), (2, 20, 41);
INSERT INTO BrNar VALUES (1, 1, 56), (1, 2, 9);

INSERT INTO Naracki VALUES (1, 1, 1, 56, 'N-56', '000202', NULL, '2024-03-04 00:00:00', 0, 0, 0, 0, NULL, 1, 'D', 'D',
	NULL, 'oper1', '2024-03-04 10:15:00', 'N', 'N');
INSERT INTO StaNaracki VALUES
	(1, 1, '000101', 24, 0, 'N', 52, 40, 5, 'A', 0, '', 'lit', NULL, 'D', 'D'),
	(1, 2, '000103', 7.5, 0, 'N', 45.75, 30.5, 18, 'B', 2.5, '', 'kg', NULL, 'D', 'D');

-- A receipt from the dairy (unit 1, type 10, number 14 as counted in BrDok), open, with two lines.
INSERT INTO Dokr (DokrID, Sifra_Oe, Sifra_Dok, Broj_Dok, VlIzl, Sifra_Za, Sifra_Nal, Identif_Br, Opis, Sifra_Kup,
	Datum_Dok, Uces, Kasa, Rok, Kurs, Toc200, MagVr, Danok1, Danok2, DanDokCena, DanMagCena, Kod_Danok, Sifra_Oper,
	Datum_Vnes, DodadenNa, Realiziran)
VALUES (1, 1, 10, 14, 'V', '1', 10, 'F-2024-118', 'pak.l. 0', '000201', '2024-03-03 09:00:00', 0, 0, 30, 1, 1533, 1817.1429,
	0, 73, 'D', 'D', '', 'oper1', '2024-03-03 09:05:00', '2024-03-03 09:05:00', 'N');
INSERT INTO Stavr (DokrID, RBr, VlIzl, Sifra_Art, Kolic, DokCena, MagCena, NabCena, POsn, PTar, Uces, ImeMat, EdMera,
	DanDokCena, DanMagCena)
VALUES (1, 1, 'V', '000101', 24, 42, 52, 40, 5, 'A', 0, '', '', 'D', 'D'),
	(1, 2, 'V', '000102', 20, 26.25, 33, 25, 5, 'A', 0, '', '', 'D', 'D');

INSERT INTO Popis VALUES (1, 1, '2024-03-05 00:00:00', 'Godisen popis', 'D', 'N', 'N', 991, 992, 0, 0, NULL);

-- Taken from the handheld's lists (7 days back): an open order from the dairy (unit 1, type 2, number 8) and
-- an open receipt from it (type 10, number 13), both from yesterday; an order closed as realised (1-1/55)
-- though its line was not delivered.
INSERT INTO Naracki VALUES (901, 1, 2, 8, 'N-8', '000201', NULL, date('now', 'localtime', '-1 day') || ' 00:00:00', 0, 0, 30, 0,
	NULL, 1, 'D', 'D', NULL, 'oper1', datetime('now', 'localtime', '-1 day'), 'N', 'N'),
	(902, 1, 1, 55, 'N-55', '000202', NULL, '2024-03-01 00:00:00', 0, 0, 0, 0, NULL, 1, 'D', 'D', NULL, 'oper1',
	'2024-03-01 10:00:00', 'D', 'N');
INSERT INTO StaNaracki VALUES
	(901, 1, '000101', 36, 0, 'N', 42, 52, 5, 'A', 0, '', 'lit', NULL, 'D', 'D'),
	(901, 2, '000105', 40, 0, 'N', 110, 135, 18, 'B', 0, '', 'kom', NULL, 'D', 'D'),
	(902, 1, '000102', 10, 0, 'N', 33, 25, 5, 'A', 0, '', 'kom', NULL, 'D', 'D');
INSERT INTO Dokr (DokrID, Sifra_Oe, Sifra_Dok, Broj_Dok, VlIzl, Sifra_Za, Sifra_Nal, Identif_Br, Opis, Sifra_Kup,
	Datum_Dok, Uces, Kasa, Rok, Kurs, Toc200, DanDokCena, DanMagCena, Kod_Danok, Sifra_Oper, Datum_Vnes, Realiziran)
VALUES (901, 1, 10, 13, 'V', '1', 10, 'F-2024-131', 'pak.l. 0', '000201', date('now', 'localtime', '-1 day') || ' 09:00:00',
	0, 0, 30, 1, 0, 'D', 'D', '', 'oper1', datetime('now', 'localtime', '-1 day'), 'N');
INSERT INTO Stavr (DokrID, RBr, VlIzl, Sifra_Art, Kolic, DokCena, MagCena, NabCena, POsn, PTar, Uces, ImeMat, EdMera,
	DanDokCena, DanMagCena)
VALUES (901, 1, 'V', '000105', 60, 110, 135, 95, 18, 'B', 0, '', '', 'D', 'D');
-- Open orders of unit 2 for the confirmation jobs (a document, an order, a return of what is delivered above the
-- order, then 4 to 8 for the server settings and errors), so that posting them leaves order 1-1/56 open.
INSERT INTO Naracki VALUES (2, 2, 1, 1, 'N-2-1', '000202', NULL, '2024-03-06 00:00:00', 0, 0, 0, 0, NULL, 1, 'D', 'D',
	NULL, 'oper1', '2024-03-06 10:00:00', 'N', 'N'),
	(3, 2, 1, 2, 'N-2-2', '000202', NULL, '2024-03-06 00:00:00', 0, 0, 0, 0, NULL, 1, 'D', 'D',
	NULL, 'oper1', '2024-03-06 10:05:00', 'N', 'N'),
	(4, 2, 1, 3, 'N-2-3', '000202', NULL, '2024-03-06 00:00:00', 0, 0, 0, 0, NULL, 1, 'D', 'D',
	NULL, 'oper1', '2024-03-06 10:10:00', 'N', 'N');
INSERT INTO StaNaracki VALUES
	(2, 1, '000101', 12, 0, 'N', 52, 40, 5, 'A', 0, '', 'lit', NULL, 'D', 'D'),
	(2, 2, '000102', 10, 0, 'N', 33, 25, 5, 'A', 0, '', 'kom', NULL, 'D', 'D'),
	(3, 1, '000101', 6, 0, 'N', 52, 40, 5, 'A', 0, '', 'lit', NULL, 'D', 'D'),
	(3, 2, '000102', 4, 0, 'N', 33, 25, 5, 'A', 0, '', 'kom', NULL, 'D', 'D'),
	(4, 1, '000101', 10, 0, 'N', 52, 40, 5, 'A', 0, '', 'lit', NULL, 'D', 'D'),
	(4, 2, '000102', 5, 0, 'N', 33, 25, 5, 'A', 0, '', 'kom', NULL, 'D', 'D');
INSERT INTO Naracki (NarID, Sifra_Oe, Sifra_Nar, Broj_Nar, Sifra_Kup, Datum_Nar, Realiziran)
	SELECT Broj + 1, 2, 1, Broj, '000202', '2024-03-07 00:00:00', 'N' FROM (SELECT 4 AS Broj UNION SELECT 5 UNION SELECT 6
	UNION SELECT 7 UNION SELECT 8);
INSERT INTO StaNaracki (NarID, RBr, Sifra_Art, Kolic, Realiz_Kolic, Realiziran, DokCena, MagCena, POsn, PTar, Uces, EdMera,
	DanDokCena, DanMagCena)
	SELECT NarID, 1, '000101', 7, 0, 'N', 52, 40, 5, 'A', 0, 'lit', 'D', 'D' FROM Naracki WHERE Sifra_Oe = 2 AND Broj_Nar >= 4;
-- An open receipt of unit 2 (10-1) to be taken and confirmed as an order (NarIliDokr NAR), which links it to the order.
INSERT INTO Dokr (Sifra_Oe, Sifra_Dok, Broj_Dok, VlIzl, Sifra_Za, Sifra_Nal, Sifra_Kup, Datum_Dok, Kurs, Toc200, DanDokCena,
	DanMagCena, Sifra_Oper, Datum_Vnes, Realiziran)
VALUES (2, 10, 1, 'V', '1', 10, '000201', '2024-03-07 09:00:00', 1, 250.2, 'D', 'D', 'oper1', '2024-03-07 09:05:00', 'N');
INSERT INTO Stavr (DokrID, RBr, VlIzl, Sifra_Art, Kolic, DokCena, MagCena, NabCena, POsn, PTar, Uces, ImeMat, EdMera,
	DanDokCena, DanMagCena)
SELECT DokrID, 1, 'V', '000101', 6, 42, 52, 40, 5, 'A', 0, '', '', 'D', 'D' FROM Dokr WHERE Sifra_Oe = 2 AND Sifra_Dok = 10;
