-- SP_RealSoglStaNarac: marks the order header realised ('D') when none of its lines is left open, else 'N'
-- (stand-in for the central server's procedure of that name). Returns 0, or 1 when there is no such order.
SELECT 1 AS "@RETURN_VALUE";
SELECT 0 AS "@RETURN_VALUE" FROM Naracki
WHERE Sifra_Oe = CAST(@sifra_oe AS int) AND Sifra_Nar = CAST(@sifra_nar AS int) AND Broj_Nar = CAST(@broj_nar AS int);
UPDATE Naracki SET Realiziran = CASE WHEN EXISTS (SELECT 1 FROM StaNaracki L WHERE L.NarID = Naracki.NarID
		AND COALESCE(L.Realiziran, 'N') <> 'D') THEN 'N' ELSE 'D' END
WHERE Sifra_Oe = CAST(@sifra_oe AS int) AND Sifra_Nar = CAST(@sifra_nar AS int) AND Broj_Nar = CAST(@broj_nar AS int);
