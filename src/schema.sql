-- The database the control reads: partners, the register's invoices and their collections or
-- payments, and the register's stored procedure.
CREATE TABLE ap_Parteneri (IdPartener int PRIMARY KEY, Nume nvarchar(100), CodFiscal nvarchar(20), Visible int)
GO
-- TipJurnal: 1 = sales, 2 = purchases
CREATE TABLE ap_Facturi (IdFactura int PRIMARY KEY, IdAuthor int, TipJurnal int, IdPartener int, Numar nvarchar(20), Data datetime, Baza float, TVA float)
GO
CREATE TABLE ap_Incasari (IdIncasare int PRIMARY KEY, IdFactura int, Data datetime, Suma float)
GO
CREATE PROCEDURE CONTA_RAPORT_TVA_INCASARE @IdAuthor int, @Dela datetime, @PanaLa datetime, @TipJurnal int, @IdPartener int
AS
SELECT f.Numar, f.Data, p.Nume, p.CodFiscal, f.Baza, f.TVA, f.Baza + f.TVA AS Total
FROM ap_Facturi f JOIN ap_Parteneri p ON p.IdPartener = f.IdPartener
WHERE f.IdAuthor = @IdAuthor AND f.TipJurnal = @TipJurnal AND f.Data BETWEEN @Dela AND @PanaLa
AND (@IdPartener = 0 OR f.IdPartener = @IdPartener)
ORDER BY f.Data, f.Numar;
SELECT f.Numar, i.Data, i.Suma, ROUND(i.Suma * f.TVA / (f.Baza + f.TVA), 2) AS TVAExigibil
FROM ap_Incasari i JOIN ap_Facturi f ON f.IdFactura = i.IdFactura
WHERE f.IdAuthor = @IdAuthor AND f.TipJurnal = @TipJurnal AND i.Data BETWEEN @Dela AND @PanaLa
AND (@IdPartener = 0 OR f.IdPartener = @IdPartener)
ORDER BY i.Data, f.Numar;
GO
