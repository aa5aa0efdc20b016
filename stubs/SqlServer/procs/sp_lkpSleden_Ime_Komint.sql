-- sp_lkpSleden_Ime_Komint @Ime, @Tabela, @Nacin, @SlednaSifra OUTPUT, @SlednoIme OUTPUT, @SlednoIme2 OUTPUT,
-- @Rok_Dobav OUTPUT, @PriemPoNar OUTPUT, @Priv_Lice OUTPUT: stand-in for the central server's procedure of that
-- name. Gives the first partner in name order whose name is @Ime or after it (@Nacin 'SledenEdnakov'; other modes:
-- strictly after it), case ignored: code, name, address, delivery days, receipt-by-order and private-person marks.
-- Returns 0 when one is found, else 1 with empty outputs.
SELECT '' AS "@SlednaSifra", '' AS "@SlednoIme", '' AS "@SlednoIme2", 0 AS "@Rok_Dobav", '' AS "@PriemPoNar",
	'' AS "@Priv_Lice", 1 AS "@RETURN_VALUE";
SELECT Sifra_Kup AS "@SlednaSifra", ImeKup AS "@SlednoIme", Adresa AS "@SlednoIme2", Rok_Dobav AS "@Rok_Dobav",
	PriemPoNar AS "@PriemPoNar", Priv_Lice AS "@Priv_Lice", 0 AS "@RETURN_VALUE"
FROM Komint
WHERE ImeKup > @Ime OR ImeKup = @Ime AND @Nacin = 'SledenEdnakov'
ORDER BY ImeKup, Sifra_Kup LIMIT 1;
