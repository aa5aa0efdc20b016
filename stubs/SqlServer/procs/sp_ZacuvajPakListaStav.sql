-- sp_ZacuvajPakListaStav @Sifra_oe, @Mesto_Pak, @Sifra_Pak, @Broj_Pak, @Sifra_Art, @Kolicina, @Kutija, @Sifra_Nar,
-- @Broj_Nar, @BarKodPak, @Rbr: stand-in for the central server's procedure of that name. Saves line @Rbr of packing
-- list @Broj_Pak; a line number already saved fails.
INSERT INTO PakListaStav (Sifra_Oe, Mesto_Pak, Sifra_Pak, Broj_Pak, Rbr, Sifra_Art, Kolicina, Kutija, Sifra_Nar,
	Broj_Nar, BarKodPak)
VALUES (@Sifra_oe, @Mesto_Pak, @Sifra_Pak, @Broj_Pak, @Rbr, @Sifra_Art, @Kolicina, @Kutija, @Sifra_Nar, @Broj_Nar,
	@BarKodPak);
