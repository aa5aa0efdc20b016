-- Try settings of WMobMagDOb5's local database (eKonfig): the central SQL Server stand-in on
-- 127.0.0.1,PORT (the start sets the address, the tests put PORT in), unit 1, no scanner (pocket_pc X:
-- typed input), documents of type 20 (the header's document type starts at Sifra_Nar_Vo_Nar),
-- scale labels '21' + item code (5 digits) + weight in grams (5 digits).
INSERT INTO eKonfig (KojP, MakStrana, IPAdr, ImeBaza, Lib_Pecat, PecKade, AzServer, Sifra_Oe_Pak, Mesto_Pak,
  Sifra_Dok_Vo_Dokr, Sifra_Nar_Vo_Nar, ImeKor, password, pocket_pc, PovrziPriAppStart, NarIliDokr,
  DozvoliSifraDok, ListaTipNar, TipNarPovrat, TipDokPovrat, KojComPortPec, ImeEtiketa, dali_zemi_dok,
  barvaga_1_prefix, barvaga_1_poc_sifr, barvaga_1_dolz_sifr, barvaga_1_poc_tez, barvaga_1_dolz_tez,
  barvaga_1_bar_vo_bar, barvaga_1_tip_podat, barvaga_1_prefix_nom)
VALUES ('E', 'N', '127.0.0.1,PORT', 'wtrgVIN', '1', '', 'D', '1', '1',
  20, 20, 'wmob', 'wmob', 'X', 'D', 'DOK',
  'D', '1', '2', '30', 'COM1', 'Flex', 'D',
  '21', 3, 5, 8, 5, 'N', 'K', '');
-- Document types a user may type in the header besides Sifra_Nar_Vo_Nar.
UPDATE eKonfig SET SifNarDozvZaRab = '20';
