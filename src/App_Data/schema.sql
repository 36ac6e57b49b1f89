-- Tables of the back office (SQL Server). Columns follow the order of their model's properties, since
-- GenericRepository maps columns to properties by position; a combo shows its table's second column.
CREATE TABLE dbo.tbl_GruposFuncionarios (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    stringNome NVARCHAR(100) NOT NULL,
    bitBackOffice BIT NOT NULL DEFAULT 0,
    bitFrontOffice BIT NOT NULL DEFAULT 0,
    bitEliminado BIT NOT NULL DEFAULT 0,
    bitFrontOfficeGestao BIT NOT NULL DEFAULT 0
);

CREATE TABLE dbo.tbl_Empresas (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    stringNomeEmpresa NVARCHAR(100) NOT NULL,
    bitEliminado BIT NOT NULL DEFAULT 0
);

CREATE TABLE dbo.tbl_Funcionarios (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    intNumeroInterno INT,
    stringNomeCompleto NVARCHAR(200),
    intPin INT,
    intIdGrupo INT,
    bitDiasAcessoSegundaFeira BIT NOT NULL DEFAULT 0,
    bitDiasAcessoTercaFeira BIT NOT NULL DEFAULT 0,
    bitDiasAcessoQuartaFeira BIT NOT NULL DEFAULT 0,
    bitDiasAcessoQuintaFeira BIT NOT NULL DEFAULT 0,
    bitDiasAcessoSextaFeira BIT NOT NULL DEFAULT 0,
    bitDiasAcessoSabado BIT NOT NULL DEFAULT 0,
    bitDiasAcessoDomingo BIT NOT NULL DEFAULT 0,
    bitAtivo BIT NOT NULL DEFAULT 0,
    stringUsername NVARCHAR(100),
    stringPassword NVARCHAR(100),
    stringCodigoCartao NVARCHAR(100),
    bitIsLoggedIn BIT NOT NULL DEFAULT 0,
    bitPasswordReset BIT NOT NULL DEFAULT 1,
    intIdMaquinaLoggedIn INT DEFAULT 0,
    dtmUserLoggedIn DATETIME,
    intIdEmpresa INT,
    bitEliminado BIT NOT NULL DEFAULT 0
);

CREATE TABLE dbo.tbl_TiposArtigo (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    stringNome NVARCHAR(100) NOT NULL,
    bitEliminado BIT NOT NULL DEFAULT 0,
    stringCaminhoImagem NVARCHAR(260)
);

CREATE TABLE dbo.tbl_Artigos (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    stringNome NVARCHAR(100) NOT NULL,
    stringDescricao NVARCHAR(500),
    stringCaminhoImagem NVARCHAR(260),
    intIdTipoArtigo INT,
    bitEliminado BIT NOT NULL DEFAULT 0,
    bitJustificacao BIT NOT NULL DEFAULT 0
);

CREATE TABLE dbo.tbl_ArtigosPorGrupo (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    intIdGrupo INT NOT NULL,
    intIdArtigo INT NOT NULL,
    intQtd INT,
    intQtdMaxDia INT,
    bitEliminado BIT NOT NULL DEFAULT 0,
    intPeriodoMeses INT,
    intNumeroInicioMes INT,
    bitIsMensal BIT NOT NULL DEFAULT 0,
    bitRequerJustificacao BIT NOT NULL DEFAULT 0,
    bitRequerDevolucao BIT NOT NULL DEFAULT 0
);

CREATE TABLE dbo.tbl_ArtigosPorGrupoValidade (
    intId INT IDENTITY(1,1) PRIMARY KEY,
    intIdArtigo INT NOT NULL,
    intIdLinhaArtigoPorGrupo INT NOT NULL,
    bitEliminado BIT NOT NULL DEFAULT 0,
    intNumeroMesInicio INT,
    intNumeroAnoInicio INT,
    intNumeroMesControlo INT,
    intNumeroAnoControlo INT
);
