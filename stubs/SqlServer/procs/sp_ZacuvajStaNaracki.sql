-- sp_ZacuvajStaNaracki: saves one line of order @NarID, nothing of it delivered yet (stand-in for the central
-- server's procedure of that name). A line number already on the order fails.
INSERT INTO StaNaracki (NarID, RBr, Sifra_Art, Kolic, Realiz_Kolic, Realiziran, DokCena, MagCena, POsn, PTar, Uces,
	ImeMat, EdMera, DanDokCena, DanMagCena)
VALUES (@NarID, @RBr, @Sifra_art, @Kolic, 0, 'N', @DokCena, @MagCena, @POsn, @PTar, @Uces, @ImeMat, @EdMera,
	@DanDokCena, @DanMagCena);
