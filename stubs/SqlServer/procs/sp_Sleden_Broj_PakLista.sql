-- sp_Sleden_Broj_PakLista @Sifra_oe, @Mesto_Pak, @Sifra_Pak, @Broj_Pak OUTPUT: stand-in for the central server's
-- procedure of that name. Gives the next packing list number of the unit, packing place and kind (the highest saved
-- + 1); returns 0.
SELECT COALESCE(MAX(Broj_Pak), 0) + 1 AS "@Broj_Pak" FROM PakLista
WHERE Sifra_Oe = @Sifra_oe AND Mesto_Pak IS @Mesto_Pak AND Sifra_Pak = @Sifra_Pak;
