-- sp_ZacuvajDokr: saves one stock document header (stand-in for the central server's procedure of that name).
-- The number is @Broj_Dok when above 0 and free for the unit, type and leg (@Imadodatna: 'D'/'P' for the two
-- legs of a transfer); otherwise the next after the unit's counter (BrDok) and its documents, and the return
-- value is then 55500 (saved under another number). The counter keeps the highest number of the unit's own
-- documents (not of a transfer's receiving leg 'P'). Gives back @Broj_Dok and the new header's @dokrid.
SELECT 0 AS "@RETURN_VALUE";
SELECT MAX(COALESCE((SELECT Broj_Dok FROM BrDok WHERE Sifra_Oe = @Sifra_oe AND Sifra_Dok = @Sifra_dok), 0),
		COALESCE((SELECT MAX(Broj_Dok) FROM Dokr WHERE Sifra_Oe = @Sifra_oe AND Sifra_Dok = @Sifra_dok), 0)) + 1 AS "@Broj_Dok",
	CASE WHEN COALESCE(@Broj_Dok, 0) > 0 THEN 55500 ELSE 0 END AS "@RETURN_VALUE"
WHERE COALESCE(@Broj_Dok, 0) <= 0 OR EXISTS (SELECT 1 FROM Dokr WHERE Sifra_Oe = @Sifra_oe AND Sifra_Dok = @Sifra_dok
	AND Broj_Dok = @Broj_Dok AND COALESCE(Imadodatna, '') = COALESCE(@Imadodatna, ''));
INSERT OR IGNORE INTO BrDok (Sifra_Oe, Sifra_Dok, Broj_Dok) SELECT @Sifra_oe, @Sifra_dok, 0 WHERE COALESCE(@Imadodatna, '') <> 'P';
UPDATE BrDok SET Broj_Dok = @Broj_Dok
WHERE Sifra_Oe = @Sifra_oe AND Sifra_Dok = @Sifra_dok AND Broj_Dok < @Broj_Dok AND COALESCE(@Imadodatna, '') <> 'P';
INSERT INTO Dokr (Sifra_Oe, Sifra_Dok, Broj_Dok, VlIzl, Sifra_Za, Sifra_Nal, Identif_Br, Ispratnica, Opis, Sifra_Kup,
	Sifra_Obj, Datum_Dok, Uces, Kasa, Rok, Sifra_Pat, Kto, Kurs, Toc200, MagVr, Danok1, Danok2, DanDokCena, DanMagCena,
	Kod_Danok, Sifra_Nivo, Sifra_OeNar, Sifra_Nar, Broj_Nar, Imadodatna, Sifra_Prim, Sifra_Prev, Br_Kopii, Datum_Vnes,
	DodadenNa, Realiziran)
VALUES (@Sifra_oe, @Sifra_dok, @Broj_Dok, @VlIzl, @Sifra_Za, @Sifra_nal, @identif_br, @Ispratnica, @Opis, @Sifra_Kup,
	@Sifra_obj, @Datum_dok, @Uces, @Kasa, @rok, @Sifra_Pat, @kto, @Kurs, @Toc200, @Magvr, @Danok1, @Danok2, @Dandokcena,
	@DanMagCena, @Kod_danok, @Sifra_Nivo, @Sifra_OeNar, @Sifra_Nar, @Broj_Nar, @Imadodatna, @Sifra_Prim, @Sifra_Prev,
	@Br_Kopii, datetime('now', 'localtime'), @DodadenNa, 'N');
SELECT last_insert_rowid() AS "@dokrid";
