-- sp_Pregl_TekDok: the open (not realised) stock documents for the browse grid, filtered by unit, document
-- types (@ListaTipDok: one type or a comma list), customer and first date when given (stand-in for the
-- central server's procedure of that name). NacinZatv is that of the order type the document came from.
SELECT D.Sifra_Oe AS Sifra_OE, D.Sifra_Dok, D.Broj_Dok, D.Realiziran, T.NacinZatv, D.Datum_Dok, D.Sifra_Kup, K.ImeKup,
	D.Sifra_Pat
FROM Dokr D LEFT JOIN Komint K ON K.Sifra_Kup = D.Sifra_Kup LEFT JOIN TipNarac T ON T.Sifra_Nar = D.Sifra_Nar
WHERE COALESCE(D.Realiziran, 'N') IN ('', 'N') AND (@Sifra_Oe IS NULL OR D.Sifra_Oe = @Sifra_Oe)
	AND (@ListaTipDok IS NULL OR instr(',' || replace(@ListaTipDok, ' ', '') || ',', ',' || D.Sifra_Dok || ',') > 0)
	AND (@Sifra_Kup IS NULL OR D.Sifra_Kup = @Sifra_Kup) AND (@Datum_Dok_Od IS NULL OR D.Datum_Dok >= @Datum_Dok_Od)
ORDER BY D.Datum_Dok, D.Sifra_Oe, D.Sifra_Dok, D.Broj_Dok;
