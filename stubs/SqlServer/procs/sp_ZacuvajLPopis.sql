-- sp_ZacuvajLPopis @IDPopis, @Broj INPUT/OUTPUT, @Sifra_art, @Popis, @KontrSer, @TipUred, @Rbr, @NovNacin: stand-in
-- for the central server's procedure of that name. Saves one counted line of a sheet of stock count @IDPopis, with
-- the item's price in the count's unit. For the first line (@Rbr 1) under the new way (@NovNacin 'D') it hands out
-- the count's next device sheet number (1001 to 4999) and gives it back in @Broj; the other lines bring it.
SELECT Sleden AS "@Broj" FROM (SELECT COALESCE(MAX(Broj), 1000) + 1 AS Sleden FROM LPopis
	WHERE IDPopis = @IDPopis AND Broj >= 1000 AND Broj < 5000) WHERE @Rbr = 1 AND @NovNacin = 'D';
INSERT INTO LPopis (IDPopis, Broj, Rbr, Sifra_art, Popis, Cena, KontrSer, TipUred)
SELECT @IDPopis, @Broj, @Rbr, @Sifra_art, @Popis, (SELECT COALESCE(S.Cena, K.MalCena) FROM Katart K
	LEFT JOIN Soart S ON S.Sifra_Art = K.Sifra_Art AND S.Sifra_Oe = (SELECT Sifra_Oe FROM Popis WHERE IDPopis = @IDPopis)
	WHERE K.Sifra_Art = @Sifra_art), @KontrSer, @TipUred;
UPDATE Popis SET Izmenet = 'D' WHERE IDPopis = @IDPopis;
