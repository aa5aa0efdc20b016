-- sp_ZacuvajPakLista @Sifra_oe, @Mesto_Pak, @Sifra_Pak, @Broj_Pak, @Datum, @Broj_RabN, @Sifra_Kup, @Ext_Broj,
-- @Vozilo, @MaxObidi, @Br_Kopii: stand-in for the central server's procedure of that name. Saves the header of
-- packing list @Broj_Pak; a number already saved fails.
INSERT INTO PakLista (Sifra_Oe, Mesto_Pak, Sifra_Pak, Broj_Pak, Datum, Broj_RabN, Sifra_Kup, Ext_Broj, Vozilo, Br_Kopii)
VALUES (@Sifra_oe, @Mesto_Pak, @Sifra_Pak, @Broj_Pak, @Datum, @Broj_RabN, @Sifra_Kup, @Ext_Broj, @Vozilo, @Br_Kopii);
