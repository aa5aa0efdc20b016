-- sp_PodigniMatic @Tabela ('KATART'), @Sifra: stand-in for the central server's procedure of that name. Gives the
-- catalogue row of item @Sifra (the caller reads KolkuDrg, how many of the item make one alternate unit).
SELECT * FROM Katart WHERE upper(@Tabela) = 'KATART' AND Sifra_Art = @Sifra;
