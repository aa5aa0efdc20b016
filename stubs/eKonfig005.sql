-- Try settings of wMobPopis's local database: eKonfig with the central SQL Server stand-in on
-- 127.0.0.1,PORT (the start sets the address, the tests put PORT in), no scanner (pocket_pc X: typed input), language MK;
-- eBrDok with unit 1, its lists numbered from 1.
INSERT INTO eKonfig (KojP, MakStrana, IPAdr, Kom, Dali_Pakuv, Jazik, ImeKor, ImeBaza, KlkChrSifArtPrivBar,
  AlfaSifArt, Prebar_Sirok_Art, Levo_Desno_Incr, AsortZalSamoPoz, KolkuBrz_Kom, KolkuBrz_Art, pocket_pc,
  PodTipUred, BlokBarKod, kolku_podelodimeart, PrimiNepoznatiSifri, DaliResize)
VALUES ('E', 'N', '127.0.0.1,PORT', 0, 'D', 'MK', 'wmob', 'wtrgVIN', 6,
  'N', 'N', 'N', 'N', 1, 4, 'X',
  '', 'N', 3, 'N', 'N');
INSERT INTO eBrDok (Sifra_Oe, Poc_Broj, Broj_Dok, Sifra_Dok) VALUES (1, 1, 0, 81);
