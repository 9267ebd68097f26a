-- The store database tables that EnviaCaixasNet reads and writes (SQL Server; the stand-in too).
CREATE TABLE [Fechamento de Caixa] ([Loja] INT, [Nº Caixa] INT, [Contador] INT, [Data/Hora Abertura] DATETIME, [Período Abertura] INT);
CREATE TABLE [Produto] ([Loja] INT, [Data Caixa] DATE, [Nº Cupom] INT, [Quantidade] DECIMAL(18, 3), [Preço] DECIMAL(18, 2), [Composição] BIT);
CREATE TABLE [Descontos] ([Loja] INT, [Data Caixa] DATE, [Valor Desconto] DECIMAL(18, 2));
CREATE TABLE [Caixa XML Enviado] ([Loja] INT, [Data] DATE, [Weekly] BIT);
CREATE TABLE [Log de Erros] ([Rotina] VARCHAR(100), [Erro] VARCHAR(4000), [Data/Hora] DATETIME);
