-- The tables and procedures that the parts read. T-SQL; the SQL Server stand-in in stubs/ runs it too.

CREATE TABLE ProcTaxe_Versiuni (
    Versiune int NOT NULL PRIMARY KEY,
    TipJurnal int NOT NULL,
    Descriere nvarchar(100) NOT NULL,
    ReportName nvarchar(100) NULL
)
GO
CREATE TABLE ProcTaxe_Versiuni_Detalii (
    IdDetaliu int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Versiune int NOT NULL,
    FieldName nvarchar(50) NOT NULL,
    FieldText nvarchar(200) NOT NULL
)
GO
CREATE TABLE ap_Parteneri (
    IdPartener int NOT NULL PRIMARY KEY,
    Nume nvarchar(100) NOT NULL,
    CodFiscal nvarchar(20) NULL,
    Visible int NOT NULL
)
GO
CREATE TABLE Account (
    IdAccount int NOT NULL PRIMARY KEY,
    AccountNr nvarchar(20) NOT NULL,
    Description nvarchar(100) NOT NULL
)
GO
CREATE TABLE ProcTaxe (
    IdProcTaxe int NOT NULL PRIMARY KEY,
    IdAuthor int NOT NULL,
    Description nvarchar(100) NOT NULL,
    IdAccountCC int NOT NULL,
    Taxa decimal(18,2) NOT NULL,
    Type int NOT NULL
)
GO
CREATE TABLE adm_User (
    IdUser int NOT NULL PRIMARY KEY,
    NumeUtilizator nvarchar(50) NOT NULL
)
GO
CREATE TABLE admUser (
    UsId int NOT NULL PRIMARY KEY,
    usCod nvarchar(50) NOT NULL
)
GO
-- The journal's rows: TipJurnal 1 sales, 2 purchases.
CREATE TABLE FIN_Jurnal (
    IdJurnal int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    TipJurnal int NOT NULL,
    IdAuthor int NOT NULL,
    Data datetime NOT NULL,
    NrDocument nvarchar(20) NOT NULL,
    IdPartener int NOT NULL,
    IdProcTaxe int NOT NULL,
    BazaImpozabila decimal(18,2) NOT NULL,
    TVA decimal(18,2) NOT NULL,
    Total decimal(18,2) NOT NULL
)
GO
-- The field definitions and stored values that velveRex's clsControls reads and writes
-- (clsDBSettings: NomTable, ValueTable, DenIdNomTable = IdTipDetaliu, DenIdTable = IdDet).
CREATE TABLE Detalii (
    IdDet int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    DataCreare datetime NOT NULL
)
GO
CREATE TABLE Detalii_Tipuri (
    IdTipDetaliu int NOT NULL PRIMARY KEY,
    Nume nvarchar(100) NOT NULL,
    Tip int NOT NULL,
    CampObligatoriu int NOT NULL,
    NumeControl nvarchar(100) NOT NULL
)
GO
CREATE TABLE Detalii_Valori (
    IdDet int NOT NULL,
    IdTipDetaliu int NOT NULL,
    IdLista int NOT NULL,
    Valoare nvarchar(500) NULL,
    Stare int NOT NULL,
    IdUser int NOT NULL,
    DataModificare datetime NOT NULL
)
GO
CREATE PROCEDURE FIN_JURNAL_VANZARI_VERSIUNI
    @IdAuthor int, @Dela datetime, @PanaLa datetime, @IdPartener int, @IdProcTaxe int, @Coloana1 int, @Coloana2 int, @Versiune int
AS
BEGIN
    SET NOCOUNT ON
    SELECT j.Data, j.NrDocument, p.Nume AS Partener, p.CodFiscal, j.BazaImpozabila, j.TVA, j.Total
    FROM FIN_Jurnal j INNER JOIN ap_Parteneri p ON p.IdPartener = j.IdPartener
    WHERE j.TipJurnal = 1 AND j.IdAuthor = @IdAuthor AND j.Data BETWEEN @Dela AND @PanaLa
      AND (@IdPartener = 0 OR j.IdPartener = @IdPartener) AND (@IdProcTaxe = 0 OR j.IdProcTaxe = @IdProcTaxe)
    ORDER BY j.Data, j.NrDocument
END
GO
CREATE PROCEDURE FIN_JURNAL_CUMPARARI_VERSIUNI
    @IdAuthor int, @Dela datetime, @PanaLa datetime, @IdPartener int, @IdProcTaxe int, @Coloana1 int, @Coloana2 int, @Versiune int
AS
BEGIN
    SET NOCOUNT ON
    SELECT j.Data, j.NrDocument, p.Nume AS Partener, p.CodFiscal, j.BazaImpozabila, j.TVA, j.Total
    FROM FIN_Jurnal j INNER JOIN ap_Parteneri p ON p.IdPartener = j.IdPartener
    WHERE j.TipJurnal = 2 AND j.IdAuthor = @IdAuthor AND j.Data BETWEEN @Dela AND @PanaLa
      AND (@IdPartener = 0 OR j.IdPartener = @IdPartener) AND (@IdProcTaxe = 0 OR j.IdProcTaxe = @IdProcTaxe)
    ORDER BY j.Data, j.NrDocument
END
GO
