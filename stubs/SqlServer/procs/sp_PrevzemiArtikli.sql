-- sp_PrevzemiArtikli @Sifra_Oe, @Datum_Dok, @Aktiven: stand-in for the central server's procedure of that name.
-- The item catalogue for the stock count of unit @Sifra_Oe (its own price in Soart, where it has one, as MalCena):
-- only the items changed since @Datum_Dok when it is given, only the active ones when @Aktiven is 'D'.
SELECT K.Sifra_Art, K.ImeArt, K.EdMera, K.Nom, K.DogCena, CAST(COALESCE(S.Cena, K.MalCena) AS REAL) AS MalCena, K.GotCena,
	K.SodrziEd, K.ImaKomerc
FROM Katart K LEFT JOIN Soart S ON S.Sifra_Oe = CAST(@Sifra_Oe AS int) AND S.Sifra_Art = K.Sifra_Art
WHERE (@Datum_Dok IS NULL OR K.Datum_Izm >= @Datum_Dok) AND (@Aktiven IS NULL OR K.Aktiven = @Aktiven)
ORDER BY K.Sifra_Art;
