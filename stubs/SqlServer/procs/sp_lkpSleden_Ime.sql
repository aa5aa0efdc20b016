-- sp_lkpSleden_Ime @Ime, @Tabela ('KATART' or 'KOMINT'), @Nacin, @SlednaSifra OUTPUT, @SlednoIme OUTPUT,
-- @SlednoIme2 OUTPUT: stand-in for the central server's procedure of that name. Gives the first item (with its unit
-- of measure as the second name) or partner (with its address) in name order whose name is @Ime or after it
-- (@Nacin 'SledenEdnakov'; other modes: strictly after it), case ignored. Returns 0 when one is found, else 1 with
-- empty outputs.
SELECT '' AS "@SlednaSifra", '' AS "@SlednoIme", '' AS "@SlednoIme2", 1 AS "@RETURN_VALUE";
SELECT Sifra AS "@SlednaSifra", Ime AS "@SlednoIme", Ime2 AS "@SlednoIme2", 0 AS "@RETURN_VALUE" FROM (
	SELECT Sifra_Art AS Sifra, ImeArt AS Ime, EdMera AS Ime2 FROM Katart WHERE upper(@Tabela) = 'KATART'
	UNION ALL SELECT Sifra_Kup, ImeKup, Adresa FROM Komint WHERE upper(@Tabela) = 'KOMINT')
WHERE Ime COLLATE NOCASE > @Ime OR Ime COLLATE NOCASE = @Ime AND @Nacin = 'SledenEdnakov'
ORDER BY Ime COLLATE NOCASE, Sifra LIMIT 1;
