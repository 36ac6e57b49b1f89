Imports System.Data.SqlClient
Imports BackofficeValdevioVending.Repositories

' The data layer (GenericRepository, SQLQueryRepository) against the SQL Server stand-in.
<Collection("BaseDados")>
Public Class DadosTests
    <Fact>
    Public Sub LeModelosComONomeDoCombo()
        Dim admin = GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE stringUsername = 'admin'").Single()
        Assert.Equal(1, admin.intId.Value)
        Assert.Equal("Administrador", admin.stringNomeCompleto.Value)
        Assert.Equal(True, admin.bitAtivo.Value)
        Assert.Equal("Administração", admin.intIdGrupo.ComboValue.Value)
        Assert.Equal("Empresa Principal", admin.intIdEmpresa.ComboValue.Value)
    End Sub

    <Fact>
    Public Sub AdicionaAlteraEEliminaLinhas()
        Assert.True(GenericRepository.AddRow(Of Funcionario)(BaseDadosFixture.Formulario("Funcionarios.stringNomeCompleto", "Ana Lopes", "Funcionarios.intIdGrupo", "2", "Funcionarios.bitAtivo", "true,false", "Funcionarios.bitDiasAcessoDomingo", "false", "Funcionarios.stringUsername", "ana"), "tbl_Funcionarios"))
        Dim ana = GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE stringUsername = 'ana'").Single()
        Assert.Equal(True, ana.bitAtivo.Value)
        Assert.Equal(False, ana.bitDiasAcessoDomingo.Value)
        Assert.Equal(True, ana.bitPasswordReset.Value)

        Assert.True(GenericRepository.UpdateRow(Of Funcionario)(BaseDadosFixture.Formulario("Funcionarios.intId", ana.intId.Value.ToString(), "Funcionarios.stringNomeCompleto", "Ana M. Lopes", "Funcionarios.bitAtivo", "false", "Funcionarios.bitDiasAcessoDomingo", "true,false"), "tbl_Funcionarios"))
        ana = GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE intId = " & ana.intId.Value).Single()
        Assert.Equal("Ana M. Lopes", ana.stringNomeCompleto.Value)
        Assert.Equal(False, ana.bitAtivo.Value)
        Assert.Equal(True, ana.bitDiasAcessoDomingo.Value)
        Assert.False(GenericRepository.UpdateRow(Of Funcionario)(BaseDadosFixture.Formulario("Funcionarios.stringNomeCompleto", "sem id"), "tbl_Funcionarios"))

        SQLQueryRepository.deleteRow("tbl_Funcionarios", "intId", ana.intId.Value)
        Assert.Empty(GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE bitEliminado = 0 AND stringUsername = 'ana'"))
    End Sub

    <Fact>
    Public Sub ConsultasProprias()
        Dim id = SQLQueryRepository.addRowCustomAndReturnID("INSERT INTO tbl_ArtigosPorGrupo ([intIdGrupo], [intIdArtigo], [intQtd], [intQtdMaxDia], [bitEliminado]) VALUES (3, 2, 1, 1, 0)")
        SQLQueryRepository.addRowCustom("INSERT INTO tbl_ArtigosPorGrupoValidade ([intIdArtigo], [intIdLinhaArtigoPorGrupo], [bitEliminado]) VALUES (2, " & id & ", 0)")
        Dim linha = CType(SQLQueryRepository.getCustomDataFromSQL("SELECT dbo.tbl_ArtigosPorGrupo.intId, dbo.tbl_Artigos.stringNome FROM dbo.tbl_Artigos INNER JOIN dbo.tbl_ArtigosPorGrupo ON dbo.tbl_Artigos.intId = dbo.tbl_ArtigosPorGrupo.intIdArtigo WHERE dbo.tbl_ArtigosPorGrupo.intIdGrupo = 3").Single(), Object())
        Assert.Equal(New Object() {id, "Botas de segurança"}, linha)
        Dim validade = CType(CType(SQLQueryRepository.getOneRowFromTable("tbl_ArtigosPorGrupoValidade", "WHERE intIdLinhaArtigoPorGrupo = " & id), Object())(0), Object())
        Assert.Equal(2, validade(1))
        Assert.Equal(DBNull.Value, validade(7))
    End Sub

    <Fact>
    Public Sub CredenciaisSoDoRegisto()
        Dim ligacao As New SqlConnectionStringBuilder(ConnectionHelper.GetConnectionString())
        Assert.Equal("", ligacao.UserID)
        Assert.Equal("", ligacao.Password)
    End Sub

    <Fact>
    Public Sub UsernameExiste()
        Assert.True(SQLQueryRepository.IsUsernameExists("admin"))
        Assert.True(SQLQueryRepository.IsUsernameExists("ADMIN"))
        Assert.False(SQLQueryRepository.IsUsernameExists("ninguem"))
    End Sub

    <Fact>
    Public Sub InstrucaoErradaDaSqlException()
        Assert.Throws(Of SqlException)(Sub() SQLQueryRepository.getCustomDataFromSQL("SELECT * FROM tbl_NaoExiste"))
        Assert.Equal("Sem Empresa Atribuida", SQLQueryRepository.getAllDataFromTable("tbl_Empresas", "WHERE colunaErrada = 1")(0)(0))
        Assert.Throws(Of SqlException)(Function() SQLQueryRepository.getAllDataFromTable("tbl_NaoExiste", ""))
    End Sub
End Class
