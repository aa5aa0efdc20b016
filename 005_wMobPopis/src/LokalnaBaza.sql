-- Local database of wMobPopis (the .sdf, an SQLite file here): sqlite3 wMobPopis.sdf < LokalnaBaza.sql
-- nchar columns compare without trailing blanks, as in SQL Server Compact (COLLATE RTRIM).

CREATE TABLE eKonfig (
  KojP nvarchar(1), MakStrana nvarchar(1), IPAdr nvarchar(50), Kom smallint, Dali_Pakuv nchar(1) COLLATE RTRIM,
  Jazik nvarchar(2), ImeKor nvarchar(50), ImeBaza nvarchar(50), KlkChrSifArtPrivBar int,
  AlfaSifArt nchar(1) COLLATE RTRIM, Prebar_Sirok_Art nchar(1) COLLATE RTRIM, Levo_Desno_Incr nchar(1) COLLATE RTRIM,
  AsortZalSamoPoz nchar(1) COLLATE RTRIM, KolkuBrz_Kom int, KolkuBrz_Art int,
  pocket_pc nchar(1) COLLATE RTRIM, PodTipUred nchar(1) COLLATE RTRIM, BlokBarKod nchar(1) COLLATE RTRIM,
  kolku_podelodimeart int, PrimiNepoznatiSifri nchar(1) COLLATE RTRIM, DaliResize nchar(1) COLLATE RTRIM
);

CREATE TABLE eBrDok (Sifra_Oe smallint, Poc_Broj int, Broj_Dok int, Sifra_Dok smallint);

CREATE TABLE ePopis (
  Sifra_Oe smallint, Broj_Lista int, Datum datetime, Opis nvarchar(50), Br_Pec smallint,
  Prenesen nchar(1) COLLATE RTRIM, PopisId int
);

CREATE TABLE ePopListi (
  Sifra_Oe smallint, Broj_Lista int, Sifra_Art nvarchar(20), Kolic decimal(18,4), PopisID int, Rbr int
);

CREATE TABLE eKatart (
  Sifra_Art nvarchar(20), ImeArt nvarchar(40), EdMera nvarchar(5), Nom nvarchar(50), Cena decimal(18,4),
  Sostojba decimal(18,4), ProcOsn decimal(18,4), SodrziEd decimal(18,4), ImaKomerc int, Tezina float,
  ProcAlk decimal(18,4), MalCena decimal(18,4), GotCena decimal(18,4), Sifra_Amb nchar(6) COLLATE RTRIM,
  KolkuDrg decimal(18,4), Rabat_Dali nchar(1) COLLATE RTRIM, Sifra_Podelba nvarchar(20), Reden_Broj int
);

CREATE TABLE eABarKod (Sifra_Art nvarchar(20), Nom nvarchar(50));

CREATE TABLE ePodelbiArt (Sifra nvarchar(20), PrvaSifra nvarchar(20), Reden_broj int);
