-- SP_PodigniStaNarac_Mob: the open lines of the order with the key unit, type and number, each with the
-- quantity still to deliver (stand-in for the central server's procedure of that name). With @Lokacija only
-- the lines of that location or of none. Cena is the item's price in unit @Sifra_OE_ZaCeni (the line's own
-- stock price when the unit has none); DanCena says whether the line's prices hold VAT.
SELECT L.Sifra_Art, COALESCE(NULLIF(L.ImeMat, ''), K.ImeArt) AS ImeArt, COALESCE(NULLIF(L.EdMera, ''), K.EdMera) AS EdMera,
	L.Kolic - COALESCE(L.Realiz_Kolic, 0) AS Kolic, K.ImaKomerc, L.DokCena, L.Uces, L.POsn, L.PTar,
	COALESCE(S.Cena, L.MagCena) AS Cena, L.DanMagCena AS DanCena
FROM Naracki N JOIN StaNaracki L ON L.NarID = N.NarID LEFT JOIN Katart K ON K.Sifra_Art = L.Sifra_Art
	LEFT JOIN Soart S ON S.Sifra_Oe = @Sifra_OE_ZaCeni AND S.Sifra_Art = L.Sifra_Art
WHERE N.Sifra_Oe = @Sifra_Oe AND N.Sifra_Nar = @Sifra_Nar AND N.Broj_Nar = @Broj_Nar
	AND COALESCE(L.Realiziran, 'N') <> 'D' AND (@Lokacija IS NULL OR L.Lokacija IS NULL OR L.Lokacija = @Lokacija)
ORDER BY L.RBr;
