-- sp_lkpSleden @Sifra, @Tabela ('KATART' or 'KOMINT'), @Nacin, @AlfaMoze, @SlednaSifra OUTPUT, @SlednoIme OUTPUT,
-- @SlednoIme2 OUTPUT: stand-in for the central server's procedure of that name. Gives the item (with its unit of
-- measure as the second name) or partner (with its address) whose code is @Sifra, for @Nacin 'TOCEN', else the
-- next one in code order; with @AlfaMoze 'N' only all-digit codes count. Returns 0 when one is found, else 1 with
-- empty outputs.
SELECT '' AS "@SlednaSifra", '' AS "@SlednoIme", '' AS "@SlednoIme2", 1 AS "@RETURN_VALUE";
SELECT Sifra AS "@SlednaSifra", Ime AS "@SlednoIme", Ime2 AS "@SlednoIme2", 0 AS "@RETURN_VALUE" FROM (
	SELECT Sifra_Art AS Sifra, ImeArt AS Ime, EdMera AS Ime2 FROM Katart WHERE upper(@Tabela) = 'KATART'
	UNION ALL SELECT Sifra_Kup, ImeKup, Adresa FROM Komint WHERE upper(@Tabela) = 'KOMINT')
WHERE (Sifra > @Sifra OR Sifra = @Sifra AND @Nacin = 'TOCEN') AND (@AlfaMoze IS NOT 'N' OR Sifra NOT GLOB '*[^0-9]*')
ORDER BY Sifra LIMIT 1;
