-- Local database of WMobMagDOb5 (the .sdf, an SQLite file here): sqlite3 wMobMagDob.sdf < LokalnaBaza.sql
-- nchar columns compare without trailing blanks, as in SQL Server Compact (COLLATE RTRIM).

CREATE TABLE eKonfig (
  KojP nvarchar(1), MakStrana nvarchar(1), IPAdr nvarchar(50), ImeBaza nvarchar(50), Lib_Pecat nvarchar(1),
  PecKade nvarchar(50), AzServer nvarchar(50), Sifra_Oe_Pak nvarchar(6), Mesto_Pak nvarchar(50),
  Sifra_Dok_Vo_Dokr int, Sifra_Nar_Vo_Nar int,
  -- read by name (BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma)
  ImeKor nvarchar(50), password nvarchar(50), PodTipUred nvarchar(50), pocket_pc nvarchar(50), Jazik nvarchar(50),
  MozeFaktBezNarac nvarchar(50), DokCZaPrenOdSoArt nvarchar(50), PovrziPriAppStart nvarchar(50), Elk nvarchar(50),
  TipKontrBr nvarchar(50), ListaTipNar nvarchar(100), PrasPaketiPriScan nvarchar(100), DaliResize nvarchar(50),
  TipNarSamoMag nvarchar(100), ProvNajstarLot nvarchar(50), ZalOdDrugaOE nvarchar(50), ProvOptZal nvarchar(50),
  DanCenaKatDob nvarchar(50), DanCenaNabCKatArt nvarchar(50), VratiDokCena nvarchar(50), VratiMagCena nvarchar(50),
  ProvDozvArt nvarchar(50), KlkChrSifArtPrivBar nvarchar(50), PosebniStavkiIstaSifra nvarchar(50),
  PocChrTezinaPrivBar nvarchar(50), DolzTezinaPrivBar nvarchar(50), SifArtVoPrivBar nvarchar(50),
  PrikPaketiZaImaKomerc nvarchar(50), TipNarPovrat nvarchar(50), DefTipNar nvarchar(50), ProcNabCenaZaDob nvarchar(50),
  SifraDobZaProcNabCena nvarchar(50), VratiDanMagCenaVoDok nvarchar(50), TipDokMoraNar nvarchar(50),
  TipDokPovrat nvarchar(50), ProveriMagCena nvarchar(50), DozvNerazreseni nvarchar(50), Stat_Dok_Fors nvarchar(50),
  ProvDozvKomint nvarchar(50), Kgr_AltKolic nvarchar(50), SkrijMinimize nvarchar(50), def_kopii_plista nvarchar(50),
  def_kopii_fakt nvarchar(50), DokSamoSoNarac nvarchar(50), def_posn nvarchar(50), def_tar nvarchar(50),
  def_art nvarchar(50), NarIliDokr nvarchar(50), PraznoSifraDok nvarchar(50), DozvoliSifraDok nvarchar(50),
  SifNarDozvZaRab nvarchar(100), DaliPovekeOE nvarchar(50), dali_zemi_dok nvarchar(50), ImaTrosPatn nvarchar(50),
  ImaCekovi nvarchar(50), ImaPodelbi nvarchar(50), KojComPortPec nvarchar(50), ImeEtiketa nvarchar(50),
  Mak_Bravo nvarchar(50), pras_ser_br nvarchar(50),
  -- print header (PecDok)
  ImePret nvarchar(50), Adresa nvarchar(50), Smetka nvarchar(50), Telefon nvarchar(50), TDolu1 nvarchar(100),
  TDolu2 nvarchar(100), TDolu3 nvarchar(100), Potpis1 nvarchar(50), Potpis2 nvarchar(50), DanBr nvarchar(50),
  -- scale-barcode layouts 1..5 (IfcMer)
  barvaga_1_prefix nvarchar(10), barvaga_1_poc_sifr int, barvaga_1_dolz_sifr int, barvaga_1_poc_tez int,
  barvaga_1_dolz_tez int, barvaga_1_bar_vo_bar nvarchar(1), barvaga_1_tip_podat nvarchar(1), barvaga_1_prefix_nom nvarchar(10),
  barvaga_2_prefix nvarchar(10), barvaga_2_poc_sifr int, barvaga_2_dolz_sifr int, barvaga_2_poc_tez int,
  barvaga_2_dolz_tez int, barvaga_2_bar_vo_bar nvarchar(1), barvaga_2_tip_podat nvarchar(1), barvaga_2_prefix_nom nvarchar(10),
  barvaga_3_prefix nvarchar(10), barvaga_3_poc_sifr int, barvaga_3_dolz_sifr int, barvaga_3_poc_tez int,
  barvaga_3_dolz_tez int, barvaga_3_bar_vo_bar nvarchar(1), barvaga_3_tip_podat nvarchar(1), barvaga_3_prefix_nom nvarchar(10),
  barvaga_4_prefix nvarchar(10), barvaga_4_poc_sifr int, barvaga_4_dolz_sifr int, barvaga_4_poc_tez int,
  barvaga_4_dolz_tez int, barvaga_4_bar_vo_bar nvarchar(1), barvaga_4_tip_podat nvarchar(1), barvaga_4_prefix_nom nvarchar(10),
  barvaga_5_prefix nvarchar(10), barvaga_5_poc_sifr int, barvaga_5_dolz_sifr int, barvaga_5_poc_tez int,
  barvaga_5_dolz_tez int, barvaga_5_bar_vo_bar nvarchar(1), barvaga_5_tip_podat nvarchar(1), barvaga_5_prefix_nom nvarchar(10)
);

CREATE TABLE eKatart (
  Sifra_Art nvarchar(20), ImeArt nvarchar(40), EdMera nvarchar(5), Nom nvarchar(50), Cena decimal(18,4),
  Sostojba decimal(18,4), ProcOsn decimal(18,4), SodrziEd decimal(18,4), ImaKomerc int, Tezina float,
  ProcAlk decimal(18,4), MalCena decimal(18,4), GotCena decimal(18,4), Sifra_Amb nchar(6) COLLATE RTRIM,
  KolkuDrg decimal(18,4), Rabat_Dali nchar(1) COLLATE RTRIM, Reden_Broj int
);

CREATE TABLE eABarKod (Sifra_Art nvarchar(20), Nom nvarchar(50));

CREATE TABLE ePrevoznik (Sifra_Prev nchar(6) COLLATE RTRIM, ImePrev nvarchar(40));

CREATE TABLE ePakLista (
  Sifra_Oe smallint, Broj_Pak int, Datum datetime, Broj_Rabn int, ePrenesen nchar(1) COLLATE RTRIM
);

CREATE TABLE ePakListaStav (
  Sifra_Oe smallint, Broj_Pak int, Sifra_Art nvarchar(20), Kolicina decimal(18,4), BarKodPak nvarchar(40),
  Rbr smallint, SpecOzn nvarchar(30), Paketi decimal(18,4), AltKolic decimal(18,4)
);
