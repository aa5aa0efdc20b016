-- sp_Pregl_TekNar: the open (not realised) orders for the browse grid, filtered by unit, order types
-- (@ListaTipNar: one type or a comma list), customer and first date when given, with the order type's
-- NacinZatv (stand-in for the central server's procedure of that name).
SELECT N.Sifra_Oe AS Sifra_OE, N.Sifra_Nar, N.Broj_Nar, N.Realiziran, T.NacinZatv, N.Datum_Nar, N.Sifra_Kup, K.ImeKup,
	N.Sifra_Pat
FROM Naracki N LEFT JOIN Komint K ON K.Sifra_Kup = N.Sifra_Kup LEFT JOIN TipNarac T ON T.Sifra_Nar = N.Sifra_Nar
WHERE COALESCE(N.Realiziran, 'N') IN ('', 'N') AND (@Sifra_Oe IS NULL OR N.Sifra_Oe = @Sifra_Oe)
	AND (@ListaTipNar IS NULL OR instr(',' || replace(@ListaTipNar, ' ', '') || ',', ',' || N.Sifra_Nar || ',') > 0)
	AND (@Sifra_Kup IS NULL OR N.Sifra_Kup = @Sifra_Kup) AND (@Datum_Nar_Od IS NULL OR N.Datum_Nar >= @Datum_Nar_Od)
ORDER BY N.Datum_Nar, N.Sifra_Oe, N.Sifra_Nar, N.Broj_Nar;
