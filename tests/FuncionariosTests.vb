Imports BackofficeValdevioVending.Controllers
Imports BackofficeValdevioVending.Repositories

' Jobs 2 to 9: the employee screens through HomeController and FuncionariosController.
<Collection("BaseDados")>
Public Class FuncionariosTests
    Private ReadOnly controlador As New FuncionariosController()

    Private Shared Function PorUsername(username As String) As Funcionario
        Return GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE stringUsername = '" & username & "'").Single()
    End Function

    <Fact>
    Public Sub LoginCertoGuardaOUtilizadorNaSessaoEErradoFicaNoLogin()
        Dim home As New HomeController()
        Dim contexto = BaseDadosFixture.Pedido(home)
        Dim errado = CType(home.Login(New LoginViewModel With {.Username = "admin", .Password = "errada"}), ViewResult)
        Assert.Equal("", errado.ViewName)
        Assert.Equal("Username ou password errados.", errado.ViewData("Message"))
        Assert.Null(contexto.Session("intId"))

        Dim certo = CType(home.Login(New LoginViewModel With {.Username = "Admin", .Password = "1234"}), RedirectToRouteResult)
        Assert.Equal("Index", certo.RouteValues("action"))
        Assert.Equal(1, contexto.Session("intId"))
        Assert.Equal("admin", contexto.Session("Username"))
        Assert.Equal("1234", contexto.Session("Password"))
    End Sub

    <Fact>
    Public Sub AdicionaListaEditaEEliminaFuncionario()
        Assert.False(CBool(controlador.CheckUsername("joana").Data))
        controlador.AdicionarRegisto(BaseDadosFixture.Formulario("Funcionarios.intNumeroInterno", "40", "Funcionarios.stringNomeCompleto", "Joana Reis", "Funcionarios.intIdGrupo", "3",
            "Funcionarios.bitAtivo", "true,false", "Funcionarios.bitDiasAcessoSabado", "false", "Funcionarios.stringUsername", "joana", "Funcionarios.stringPassword", "11", "Funcionarios.intIdEmpresa", "2"))
        Assert.True(CBool(controlador.CheckUsername("joana").Data))

        Dim lista = CType(CType(controlador.Index(), ViewResult).Model, List(Of Funcionario))
        Assert.Equal(lista.OrderBy(Function(f) CStr(f.stringNomeCompleto.Value)).Select(Function(f) f.intId.Value), lista.Select(Function(f) f.intId.Value))
        Dim joana = lista.Single(Function(f) f.stringUsername.Value = "joana")
        Assert.Equal("Manutenção", joana.intIdGrupo.ComboValue.Value)
        Assert.Equal("Subcontratada", joana.intIdEmpresa.ComboValue.Value)
        Assert.Equal(True, joana.bitAtivo.Value)
        Assert.Equal(False, joana.bitDiasAcessoSabado.Value)

        Dim id As Integer = joana.intId.Value
        Assert.Same(joana.GetType(), CType(controlador.Edit(id), ViewResult).Model.GetType())
        Assert.Equal("Error", CType(controlador.Edit(9999), ViewResult).ViewName)
        Assert.IsType(Of RedirectToRouteResult)(controlador.Update(BaseDadosFixture.Formulario("Funcionarios.intId", id.ToString(), "Funcionarios.stringNomeCompleto", "Joana M. Reis", "Funcionarios.bitAtivo", "false", "Funcionarios.bitDiasAcessoSabado", "true,false")))
        Assert.Equal("Error", CType(controlador.Update(BaseDadosFixture.Formulario("Funcionarios.stringNomeCompleto", "sem id")), ViewResult).ViewName)
        joana = PorUsername("joana")
        Assert.Equal("Joana M. Reis", joana.stringNomeCompleto.Value)
        Assert.Equal(False, joana.bitAtivo.Value)
        Assert.Equal(True, joana.bitDiasAcessoSabado.Value)

        SQLQueryRepository.getCustomDataFromSQL("UPDATE tbl_Funcionarios SET bitIsLoggedIn = 1, bitPasswordReset = 0 WHERE intId = " & id)
        controlador.Unlock(id)
        controlador.ResetPassword(id, 2468)
        joana = PorUsername("joana")
        Assert.Equal(False, joana.bitIsLoggedIn.Value)
        Assert.Equal(True, joana.bitPasswordReset.Value)
        Assert.Equal(2468, joana.intPin.Value)

        controlador.Delete(id)
        Assert.DoesNotContain(CType(CType(controlador.Index(), ViewResult).Model, List(Of Funcionario)), Function(f) f.intId.Value = id)
    End Sub

    <Fact>
    Public Sub PerfilMudaAPasswordDaSessao()
        Dim contexto = BaseDadosFixture.Pedido(controlador)
        controlador.AdicionarRegisto(BaseDadosFixture.Formulario("Funcionarios.stringNomeCompleto", "Pedro Sá", "Funcionarios.stringUsername", "pedro", "Funcionarios.stringPassword", "antiga"))
        Dim id = PorUsername("pedro").intId.Value.ToString()
        Assert.IsType(Of RedirectToRouteResult)(controlador.UpdatePerfil(BaseDadosFixture.Formulario("Funcionarios.intId", id, "Funcionarios.stringPassword", "nova")))
        Assert.Equal("nova", contexto.Session("Password"))
        Assert.Equal("nova", PorUsername("pedro").stringPassword.Value)
    End Sub

    <Fact>
    Public Sub ArtigosDoDepartamentoAdicionaAlteraERemove()
        BaseDadosFixture.Pedido(controlador)
        Dim pagina = CType(controlador.ArtigosUser(2), ViewResult).Model
        Assert.Equal(3, pagina.Item1.Count)
        Assert.False(pagina.Item1(0).intId.IsAdicionar)

        Dim linhas As Object() = controlador.AdicionarArtigosUser(1, 2, 4, 1, 6, 3, 1, 0, 1).Data.UpdatedData
        Dim linha As Object() = linhas(0)
        Dim id As Integer = linha(0)
        Assert.Equal(New Object() {id, 2, 1, "Luvas de nitrilo", 4, 1, False, 6, 3, True, False, True}, linha)
        Dim validade = CType(SQLQueryRepository.getCustomDataFromSQL("SELECT intIdArtigo, intNumeroMesInicio, intNumeroAnoInicio, bitEliminado FROM tbl_ArtigosPorGrupoValidade WHERE intIdLinhaArtigoPorGrupo = " & id).Single(), Object())
        Assert.Equal(New Object() {1, 3, Date.Now.Year, False}, validade)

        linhas = controlador.UpdateArtigosUser(3, 2, 2, 1, id, 12, 5, 0, 1, 0).Data.UpdatedData
        Assert.Equal(New Object() {id, 2, 3, "Óculos de proteção", 2, 1, False, 12, 5, False, True, False}, linhas(0))
        validade = CType(SQLQueryRepository.getCustomDataFromSQL("SELECT intIdArtigo, intNumeroMesInicio FROM tbl_ArtigosPorGrupoValidade WHERE intIdLinhaArtigoPorGrupo = " & id).Single(), Object())
        Assert.Equal(New Object() {3, 5}, validade)
        Assert.Single(CType(CType(controlador.ArtigosUser(2), ViewResult).Model.Item2, Object()))

        Assert.Empty(controlador.DeleteArtigosUser(id, 2).Data.UpdatedData)
        Assert.Equal(True, SQLQueryRepository.getCustomDataFromSQL("SELECT bitEliminado FROM tbl_ArtigosPorGrupoValidade WHERE intIdLinhaArtigoPorGrupo = " & id)(0)(0))
    End Sub
End Class
