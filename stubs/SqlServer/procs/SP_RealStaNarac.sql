-- SP_RealStaNarac: adds a delivered quantity to the order line of the article (stand-in for the central
-- server's procedure of that name). The quantity comes with the document's sign, so its size is added in
-- the direction of the ordered quantity (a return order's lines are negative). The line is marked
-- @realiziran when given, else 'D' once all is delivered or the order type closes on one delivery
-- (NacinZatv 'C'), else 'N'. The first line of the article not yet realised is taken. Returns 0, or 1 when
-- the order has no line of the article.
SELECT 1 AS "@RETURN_VALUE";
SELECT 0 AS "@RETURN_VALUE", L.NarID AS "@NarID", L.RBr AS "@RBr"
FROM StaNaracki L JOIN Naracki N ON N.NarID = L.NarID
WHERE N.Sifra_Oe = CAST(@sifra_oe AS int) AND N.Sifra_Nar = CAST(@sifra_nar AS int) AND N.Broj_Nar = CAST(@broj_nar AS int)
	AND trim(L.Sifra_Art) = trim(@sifra_art)
ORDER BY COALESCE(L.Realiziran, 'N') = 'D', L.RBr;
UPDATE StaNaracki SET Realiz_Kolic = COALESCE(Realiz_Kolic, 0) + CASE WHEN Kolic < 0 THEN -abs(@realiz_kolic) ELSE abs(@realiz_kolic) END,
	Realiziran = COALESCE(@realiziran, CASE WHEN abs(COALESCE(Realiz_Kolic, 0)) + abs(@realiz_kolic) >= abs(Kolic)
		OR (SELECT NacinZatv FROM TipNarac WHERE Sifra_Nar = CAST(@sifra_nar AS int)) = 'C' THEN 'D' ELSE 'N' END)
WHERE NarID = @NarID AND RBr = @RBr AND @RETURN_VALUE = 0;
