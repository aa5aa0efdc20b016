-- sp_PodigniStavr_PoDokrID: the lines of stock document @DokrID in line order, with the item's name, unit
-- and package size; Cena is the line's stock price and DanCena whether it holds VAT (stand-in for the
-- central server's procedure of that name).
SELECT S.Sifra_Art, K.ImeArt, COALESCE(NULLIF(S.EdMera, ''), K.EdMera) AS EdMera, S.Kolic, K.ImaKomerc, S.DokCena,
	S.Uces, S.POsn, S.PTar, S.MagCena AS Cena, S.DanMagCena AS DanCena
FROM Stavr S LEFT JOIN Katart K ON K.Sifra_Art = S.Sifra_Art
WHERE S.DokrID = @DokrID
ORDER BY S.RBr;
