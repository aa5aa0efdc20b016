-- sp_ZacuvajNaracki: saves one order header (stand-in for the central server's procedure of that name). The
-- number is @Broj_Nar when above 0 and free for the unit and type; otherwise the next after the unit's
-- counter (BrNar) and its orders, and the return value is then 55500 (saved under another number). The
-- counter keeps the highest number given. Gives back @Broj_Nar and the new order's @NarID.
SELECT 0 AS "@RETURN_VALUE";
SELECT MAX(COALESCE((SELECT Broj_Nar FROM BrNar WHERE Sifra_Oe = @Sifra_oe AND Sifra_Nar = CAST(@Sifra_nar AS int)), 0),
		COALESCE((SELECT MAX(Broj_Nar) FROM Naracki WHERE Sifra_Oe = @Sifra_oe AND Sifra_Nar = CAST(@Sifra_nar AS int)), 0)) + 1 AS "@Broj_Nar",
	CASE WHEN COALESCE(@Broj_Nar, 0) > 0 THEN 55500 ELSE 0 END AS "@RETURN_VALUE"
WHERE COALESCE(@Broj_Nar, 0) <= 0 OR EXISTS (SELECT 1 FROM Naracki WHERE Sifra_Oe = @Sifra_oe
	AND Sifra_Nar = CAST(@Sifra_nar AS int) AND Broj_Nar = @Broj_Nar);
INSERT OR IGNORE INTO BrNar (Sifra_Oe, Sifra_Nar, Broj_Nar) VALUES (@Sifra_oe, CAST(@Sifra_nar AS int), 0);
UPDATE BrNar SET Broj_Nar = @Broj_Nar WHERE Sifra_Oe = @Sifra_oe AND Sifra_Nar = CAST(@Sifra_nar AS int) AND Broj_Nar < @Broj_Nar;
INSERT INTO Naracki (Sifra_Oe, Sifra_Nar, Broj_Nar, Identif_Br, Sifra_Kup, Sifra_Obj, Datum_Nar, Uces, Kasa, Rok, Toc200,
	Sifra_Pat, Kurs, DanDokCena, DanMagCena, Datum_Vnes, Realiziran, Stat_Dok_Nar)
VALUES (@Sifra_oe, CAST(@Sifra_nar AS int), @Broj_Nar, @identif_br, @Sifra_Kup, @Sifra_obj, @Datum_Nar, @Uces, 0, @rok,
	@Toc200, @Sifra_Pat, @Kurs, @Dandokcena, @DanMagCena, datetime('now', 'localtime'), 'N', @Stat_Dok_Nar);
SELECT last_insert_rowid() AS "@NarID";
