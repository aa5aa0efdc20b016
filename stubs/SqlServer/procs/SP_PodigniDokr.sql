-- SP_PodigniDokr: the stock document header with the key unit, type and number (and leg @Imadodatna when
-- given), with its customer's name (stand-in for the central server's procedure of that name).
SELECT D.DokrID AS dokrid, D.Sifra_Oe AS Sifra_OE, D.Sifra_Dok, D.Broj_Dok, D.Identif_Br, D.Sifra_Kup, D.Sifra_Obj,
	D.Datum_Dok, D.Uces, D.Kasa, D.Rok, D.Toc200, D.Sifra_Pat, D.DanDokCena, D.DanMagCena, D.Sifra_Nivo, D.Sifra_Oper,
	D.Datum_Vnes, K.ImeKup
FROM Dokr D LEFT JOIN Komint K ON K.Sifra_Kup = D.Sifra_Kup
WHERE D.Sifra_Oe = @Sifra_oe AND D.Sifra_Dok = @Sifra_dok AND D.Broj_Dok = @Broj_Dok
	AND (@Imadodatna IS NULL OR D.Imadodatna = @Imadodatna)
ORDER BY D.DokrID;
