-- SP_PodigniNaracki: the order header with the key unit, type and number, with the customer's and the
-- unit's names (stand-in for the central server's procedure of that name).
SELECT N.NarID, N.Sifra_Oe AS Sifra_OE, N.Sifra_Nar, N.Broj_Nar, N.Identif_Br, N.Sifra_Kup, N.Sifra_Obj, N.Datum_Nar,
	N.Uces, N.Kasa, N.Rok, N.Toc200, N.Sifra_Pat, N.DanDokCena, N.DanMagCena, N.Sifra_Nivo, N.Sifra_Oper, N.Datum_Vnes,
	N.Realiziran, K.ImeKup, O.ImeOrg
FROM Naracki N LEFT JOIN Komint K ON K.Sifra_Kup = N.Sifra_Kup LEFT JOIN OrgEd O ON O.Sifra_Oe = N.Sifra_Oe
WHERE N.Sifra_Oe = @Sifra_Oe AND N.Sifra_Nar = @Sifra_Nar AND N.Broj_Nar = @Broj_Nar;
