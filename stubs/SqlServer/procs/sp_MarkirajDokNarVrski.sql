-- sp_MarkirajDokNarVrski: links stock document @DokrID with order @NarID and marks the document realised, so
-- it is no longer offered among the open documents (stand-in for the central server's procedure of that name).
INSERT INTO DokNarVrski (DokrID, NarID) VALUES (@DokrID, @NarID);
UPDATE Dokr SET Realiziran = 'D' WHERE DokrID = @DokrID;
