-- sp_lkpSleden_Komint @Sifra, @Tabela, @Nacin, @AlfaMoze, @SlednaSifra OUTPUT, @SlednoIme OUTPUT, @SlednoIme2 OUTPUT,
-- @Rok_Dobav OUTPUT, @PriemPoNar OUTPUT, @Priv_Lice OUTPUT: stand-in for the central server's procedure of that
-- name. Gives the partner whose code is @Sifra, for @Nacin 'TOCEN', else the next one in code order (with
-- @AlfaMoze 'N' only all-digit codes count): code, name, address, delivery days, receipt-by-order and
-- private-person marks. Returns 0 when one is found, else 1 with empty outputs.
SELECT '' AS "@SlednaSifra", '' AS "@SlednoIme", '' AS "@SlednoIme2", 0 AS "@Rok_Dobav", '' AS "@PriemPoNar",
	'' AS "@Priv_Lice", 1 AS "@RETURN_VALUE";
SELECT Sifra_Kup AS "@SlednaSifra", ImeKup AS "@SlednoIme", Adresa AS "@SlednoIme2", Rok_Dobav AS "@Rok_Dobav",
	PriemPoNar AS "@PriemPoNar", Priv_Lice AS "@Priv_Lice", 0 AS "@RETURN_VALUE"
FROM Komint
WHERE (Sifra_Kup > @Sifra OR Sifra_Kup = @Sifra AND @Nacin = 'TOCEN') AND (@AlfaMoze IS NOT 'N' OR Sifra_Kup NOT GLOB '*[^0-9]*')
ORDER BY Sifra_Kup LIMIT 1;
