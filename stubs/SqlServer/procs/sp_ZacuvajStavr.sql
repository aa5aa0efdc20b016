-- sp_ZacuvajStavr: saves one line of the stock document @dokrid (stand-in for the central server's procedure
-- of that name). The quantity carries the document's sign; a line number already on the document fails.
INSERT INTO Stavr (DokrID, RBr, VlIzl, Sifra_Art, Kolic, Alt_Kolic, DokCena, MagCena, NabCena, POsn, PTar, Uces,
	DanDokCena, DanMagCena, ImeMat, EdMera, KontrSer)
VALUES (@dokrid, @RBr, @VlIzl, @Sifra_art, @Kolic, @Alt_Kolic, @DokCena, @MagCena, @NabCena, @POsn, @PTar, @Uces,
	@DanDokCena, @DanMagCena, @ImeMat, @EdMera, @KontrSer);
