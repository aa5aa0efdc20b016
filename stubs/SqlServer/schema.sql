-- Central database of the SQL Server stand-in (SQLite, made when the stand-in starts without one):
-- the tables and columns 004 and 005 name in their statements and stored procedure calls, with the
-- SQL Server types the programs read them as. Dates are kept as text "yyyy-MM-dd HH:mm:ss".
CREATE TABLE Konfig (Zaokr_Fra int, ArtSir nvarchar(2), AlfaKatArt nchar(1), ImePret nvarchar(60));
CREATE TABLE OrgEd (Sifra_Oe smallint PRIMARY KEY, ImeOrg nvarchar(40));

-- Items, their stock and prices per unit, extra item barcodes and package barcodes (scanned as "P" + Nom).
CREATE TABLE Katart (Sifra_Art nvarchar(20) PRIMARY KEY, ImeArt nvarchar(40) COLLATE NOCASE, EdMera nvarchar(5),
	Nom nvarchar(50), Sifra_Tar nvarchar(2), ProcOsn decimal(18,2), ImaKomerc int, SodrziEd decimal(18,4),
	KolkuDrg decimal(18,4), DogCena decimal(18,4), MalCena decimal(18,4), GotCena decimal(18,4), DozvArt nchar(1),
	Sifra_Dob nvarchar(6), Aktiven nchar(1), Datum_Izm datetime, Broj_TrgKniga nvarchar(20));
CREATE TABLE Soart (Sifra_Oe smallint, Sifra_Art nvarchar(20), Cena decimal(18,4), NabCena decimal(18,4),
	Vlez decimal(18,4), Izlez decimal(18,4), OptZal decimal(18,4), PRIMARY KEY (Sifra_Oe, Sifra_Art));
CREATE TABLE ABarKod (Nom nvarchar(50) PRIMARY KEY, Sifra_Art nvarchar(20));
CREATE TABLE PakBarKod (Nom nvarchar(50) PRIMARY KEY, Sifra_Art nvarchar(20), Kolic decimal(18,4));

CREATE TABLE Komint (Sifra_Kup nvarchar(6) PRIMARY KEY, ImeKup nvarchar(70) COLLATE NOCASE, Adresa nvarchar(70),
	SMesto nvarchar(40), Posta nvarchar(10), Telefon nvarchar(30), Rok_Dobav smallint, PriemPoNar nchar(1),
	Priv_Lice nchar(1), Dozvolen nchar(1), Uces decimal(18,2));

-- Document and order types, and the last number given per unit and type.
CREATE TABLE TipDok (Sifra_Dok smallint PRIMARY KEY, ImeDok nvarchar(40), Sifra_Nal smallint, Sifra_Za nchar(1),
	Vl_Izl nchar(1), KoeKto nvarchar(40), Dev nchar(1), Plus_Minus nchar(1));
CREATE TABLE TipNarac (Sifra_Nar smallint PRIMARY KEY, ImeNar nvarchar(40), OdiVo_Sifra_Dok smallint,
	NacinZatv nchar(1), VlIzl nchar(1), DaliDev nchar(1));
CREATE TABLE BrDok (Sifra_Oe smallint, Sifra_Dok smallint, Broj_Dok int, PRIMARY KEY (Sifra_Oe, Sifra_Dok));
CREATE TABLE BrNar (Sifra_Oe smallint, Sifra_Nar smallint, Broj_Nar int, PRIMARY KEY (Sifra_Oe, Sifra_Nar));

-- Stock documents and their lines.
CREATE TABLE Dokr (DokrID integer PRIMARY KEY, Sifra_Oe smallint, Sifra_Dok smallint, Broj_Dok int, VlIzl nchar(1),
	Sifra_Za nchar(1), Sifra_Nal smallint, Identif_Br nvarchar(20), Ispratnica nvarchar(20), Opis nvarchar(60),
	Sifra_Kup nvarchar(6), Sifra_Obj int, Datum_Dok datetime, Uces decimal(18,2), Kasa decimal(18,2), Rok int,
	Sifra_Pat nvarchar(6), Kto nvarchar(10), Kurs decimal(18,4), Toc200 decimal(18,2), DanDokCena nchar(1),
	DanMagCena nchar(1), Kod_Danok nchar(1), Sifra_Nivo nvarchar(6), Sifra_OeNar smallint, Sifra_Nar smallint,
	Broj_Nar int, Imadodatna nchar(1), Sifra_Prim nvarchar(6), Sifra_Prev nvarchar(6), Br_Kopii int,
	Sifra_Oper nvarchar(10), Datum_Vnes datetime, DodadenNa datetime, MagVr decimal(18,4), Danok1 decimal(18,4),
	Danok2 decimal(18,4), Realiziran nchar(1));
CREATE TABLE Stavr (DokrID int, RBr int, VlIzl nchar(1), Sifra_Art nvarchar(20), Kolic decimal(18,4),
	Alt_Kolic decimal(18,4), DokCena decimal(18,4), MagCena decimal(18,4), NabCena decimal(18,4), POsn decimal(18,2),
	PTar nvarchar(2), Uces decimal(18,2), ImeMat nvarchar(40), EdMera nvarchar(5), KontrSer nvarchar(30),
	DanDokCena nchar(1), DanMagCena nchar(1), PRIMARY KEY (DokrID, RBr));

-- Customer orders, their lines, and which document realised which order.
CREATE TABLE Naracki (NarID integer PRIMARY KEY, Sifra_Oe smallint, Sifra_Nar smallint, Broj_Nar int,
	Identif_Br nvarchar(20), Sifra_Kup nvarchar(6), Sifra_Obj int, Datum_Nar datetime, Uces decimal(18,2),
	Kasa decimal(18,2), Rok int, Toc200 decimal(18,2), Sifra_Pat nvarchar(6), Kurs decimal(18,4), DanDokCena nchar(1),
	DanMagCena nchar(1), Sifra_Nivo nvarchar(6), Sifra_Oper nvarchar(10), Datum_Vnes datetime, Realiziran nchar(1),
	Stat_Dok_Nar nchar(1));
CREATE TABLE StaNaracki (NarID int, RBr int, Sifra_Art nvarchar(20), Kolic decimal(18,4), Realiz_Kolic decimal(18,4),
	Realiziran nchar(1), DokCena decimal(18,4), MagCena decimal(18,4), POsn decimal(18,2), PTar nvarchar(2),
	Uces decimal(18,2), ImeMat nvarchar(40), EdMera nvarchar(5), Lokacija nvarchar(20), DanDokCena nchar(1),
	DanMagCena nchar(1), PRIMARY KEY (NarID, RBr));
CREATE TABLE DokNarVrski (DokrID int, NarID int);

-- Packing lists and their lines.
CREATE TABLE PakLista (Sifra_Oe smallint, Mesto_Pak nvarchar(6), Sifra_Pak smallint, Broj_Pak int, Datum datetime,
	Broj_RabN int, Sifra_Kup nvarchar(6), Ext_Broj nvarchar(20), Vozilo nvarchar(20), Br_Kopii int,
	PRIMARY KEY (Sifra_Oe, Mesto_Pak, Sifra_Pak, Broj_Pak));
CREATE TABLE PakListaStav (Sifra_Oe smallint, Mesto_Pak nvarchar(6), Sifra_Pak smallint, Broj_Pak int, Rbr int,
	Sifra_Art nvarchar(20), Kolicina decimal(18,4), Kutija nvarchar(10), Sifra_Nar smallint, Broj_Nar int,
	BarKodPak nvarchar(50), PRIMARY KEY (Sifra_Oe, Mesto_Pak, Sifra_Pak, Broj_Pak, Rbr));

-- Stock counts (005): the count per unit and its sheets' lines.
CREATE TABLE Popis (IDPopis integer PRIMARY KEY, Sifra_Oe smallint, Datum datetime, Opis nvarchar(50),
	Celosen nchar(1), Zatvoren nchar(1), Izmenet nchar(1), Sifra_dokK smallint, Sifra_dokV smallint, Broj_dok_k int,
	Broj_dok_v int, Sifra_Kup nvarchar(6));
CREATE TABLE LPopis (IDPopis int, Broj int, Rbr int, Sifra_art nvarchar(20), Popis decimal(18,4), Cena decimal(18,4),
	KontrSer nvarchar(30), TipUred nchar(1), RokKontrDali nchar(1), PRIMARY KEY (IDPopis, Broj, Rbr));
