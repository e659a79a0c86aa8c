CREATE TABLE [dbo].[Pagamentos] (
    [pagamentoid] INT IDENTITY (1, 1) NOT NULL PRIMARY KEY,
    [valor] DECIMAL (18, 2) NOT NULL,
    [vendedor] NVARCHAR (50) NULL
)
