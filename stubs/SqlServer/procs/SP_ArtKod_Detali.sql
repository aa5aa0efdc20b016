-- SP_ArtKod_Detali @Sifra_Oe, @Nom, @Sifra_Art, @Sifra_Dob, @DanCenaKatDob, @DanCenaNabCKatArt, @VratiDokCena,
-- @VratiMagCena, @ProvDozvart, @ZalOdDrugaOe, @ProvOptZal, @DaliBrojTrgKniga: stand-in for the central server's
-- procedure of that name. Finds one item by code @Sifra_Art, else by barcode @Nom (the item's own or one in
-- ABarKod), else by package barcode when @Nom is "P" + barcode (PakBarKod; ImaKomerc is then the package's
-- quantity), and gives its details for unit @Sifra_Oe:
-- - Nabavna, the purchase price: the agreed price DogCena when @Sifra_Dob is the item's supplier or the unit has no
--   purchase price, else the unit's NabCena; DogCena holds tax when @DanCenaKatDob is 'D', NabCena when
--   @DanCenaNabCKatArt is 'D'; it comes back with tax when @VratiDokCena is 'D', without it otherwise.
-- - DokCena, the sale price: the unit's Cena (else MalCena), kept with tax, given without it when @VratiMagCena is 'N'.
-- - Uces: the discount of partner @Sifra_Dob. OptZal: the unit's stock when @ProvOptZal is 'D', its optimal
--   stock when '2'. ZalihaOdOe: the stock in unit @ZalOdDrugaOe. Broj_TrgKniga when @DaliBrojTrgKniga is 'D'.
-- The return value is 0 when the item is found, 1 when not.
SELECT 1 AS "@RETURN_VALUE";
SELECT Sifra_Art AS "@Najden", Kolic AS "@PakKolic", 0 AS "@RETURN_VALUE" FROM (
	SELECT Sifra_Art, NULL AS Kolic, 1 AS Red FROM Katart WHERE Sifra_Art = @Sifra_Art
	UNION ALL SELECT Sifra_Art, NULL, 2 FROM Katart WHERE Nom = @Nom
	UNION ALL SELECT Sifra_Art, NULL, 3 FROM ABarKod WHERE Nom = @Nom
	UNION ALL SELECT Sifra_Art, Kolic, 4 FROM PakBarKod WHERE 'P' || Nom = @Nom)
ORDER BY Red LIMIT 1;
SELECT Sifra_Art, ImeArt, Sifra_Tar, ImaKomerc, Uces,
	ROUND(NabOsnova * CASE WHEN @VratiDokCena = 'D' AND NabSoDanok <> 'D' THEN 1 + ProcOsn / 100.0
		WHEN COALESCE(@VratiDokCena, 'N') <> 'D' AND NabSoDanok = 'D' THEN 1 / (1 + ProcOsn / 100.0) ELSE 1 END, 4) AS Nabavna,
	ROUND(CASE WHEN @VratiMagCena = 'N' THEN ProdOsnova / (1 + ProcOsn / 100.0) ELSE ProdOsnova END, 4) AS DokCena,
	ProcOsn, EdMera, DozvArt, Sifra_Dob, BarKodOdBaza, OptZal, ZalihaOdOe, Broj_TrgKniga
FROM (SELECT K.Sifra_Art, K.ImeArt, K.Sifra_Tar, COALESCE(@PakKolic, K.ImaKomerc) AS ImaKomerc,
		COALESCE(P.Uces, 0) AS Uces, COALESCE(K.ProcOsn, 0) AS ProcOsn, K.EdMera, K.DozvArt, K.Sifra_Dob,
		CASE WHEN K.Sifra_Dob = @Sifra_Dob OR S.NabCena IS NULL THEN K.DogCena ELSE S.NabCena END AS NabOsnova,
		CASE WHEN K.Sifra_Dob = @Sifra_Dob OR S.NabCena IS NULL THEN COALESCE(@DanCenaKatDob, 'N')
			ELSE COALESCE(@DanCenaNabCKatArt, 'N') END AS NabSoDanok,
		COALESCE(S.Cena, K.MalCena) AS ProdOsnova,
		COALESCE(K.Nom, (SELECT MIN(Nom) FROM ABarKod WHERE Sifra_Art = K.Sifra_Art)) AS BarKodOdBaza,
		CASE @ProvOptZal WHEN 'D' THEN S.Vlez - S.Izlez WHEN '2' THEN S.OptZal END AS OptZal,
		(SELECT Vlez - Izlez FROM Soart WHERE Sifra_Oe = @ZalOdDrugaOe AND Sifra_Art = K.Sifra_Art) AS ZalihaOdOe,
		CASE WHEN @DaliBrojTrgKniga = 'D' THEN K.Broj_TrgKniga END AS Broj_TrgKniga
	FROM Katart K LEFT JOIN Soart S ON S.Sifra_Oe = CAST(@Sifra_Oe AS int) AND S.Sifra_Art = K.Sifra_Art
		LEFT JOIN Komint P ON P.Sifra_Kup = @Sifra_Dob
	WHERE K.Sifra_Art = @Najden);
