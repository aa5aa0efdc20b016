-- sp_PrevzemiBarKod @Sifra_Oe, @Datum_Dok, @Aktiven: stand-in for the central server's procedure of that name.
-- The items' extra barcodes (ABarKod; the same for every unit): only those of items changed since @Datum_Dok when
-- it is given, only those of active items when @Aktiven is 'D'.
SELECT B.Sifra_Art, B.Nom
FROM ABarKod B JOIN Katart K ON K.Sifra_Art = B.Sifra_Art
WHERE (@Datum_Dok IS NULL OR K.Datum_Izm >= @Datum_Dok) AND (@Aktiven IS NULL OR K.Aktiven = @Aktiven)
ORDER BY B.Sifra_Art, B.Nom;
