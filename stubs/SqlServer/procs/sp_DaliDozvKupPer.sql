-- sp_DaliDozvKupPer @Sifra_Kup, @Dozvolen OUTPUT: stand-in for the central server's procedure of that name. Gives
-- whether partner @Sifra_Kup may be worked with now ('D') or is blocked ('N'); an unknown partner gets ''.
SELECT '' AS "@Dozvolen";
SELECT Dozvolen AS "@Dozvolen" FROM Komint WHERE Sifra_Kup = @Sifra_Kup;
