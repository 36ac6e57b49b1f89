@ModelType Tuple(Of List(Of Artigo), Object)
@Code
    ViewBag.Title = "Artigos do departamento"
    Dim grupo = ViewContext.RouteData.Values("id")
End Code
<h2>Artigos do departamento</h2>
<form id="artigo">
    @Html.AntiForgeryToken()
    <input type="hidden" name="idUser" value="@grupo" />
    <input type="hidden" name="idLinha" value="0" />
    <p>
        <select name="idArtigo">
            @For Each artigo In Model.Item1
                @<option value="@artigo.intId.Value">@artigo.stringNome.Value</option>
            Next
        </select>
        Qtd <input type="number" name="qtd" value="1" />
        Qtd máx. dia <input type="number" name="validade" value="1" />
        Período (meses) <input type="number" name="periodoMeses" value="1" />
        Mês de início <input type="number" name="numeroInicioMes" value="1" />
        <label><input type="checkbox" name="isMensal" value="1" /> Mensal</label>
        <label><input type="checkbox" name="isJustificacao" value="1" /> Requer justificação</label>
        <label><input type="checkbox" name="isDevolver" value="1" /> Requer devolução</label>
    </p>
    <button type="button" onclick="enviar('AdicionarArtigosUser')">Adicionar</button>
    <button type="button" onclick="enviar('UpdateArtigosUser')">Guardar alteração</button>
</form>
<table border="1">
    <thead><tr><th>Artigo</th><th>Qtd</th><th>Qtd máx. dia</th><th>Período (meses)</th><th>Mês de início</th><th>Mensal</th><th></th></tr></thead>
    <tbody id="linhas"></tbody>
</table>
<script>
    var formulario = document.getElementById('artigo');
    var linhas = [];
    // Rows as the actions send them: intId, intIdGrupo, intIdArtigo, stringNome, intQtd, intQtdMaxDia, bitEliminado, intPeriodoMeses, intNumeroInicioMes, bitIsMensal
    function desenhar(dados) {
        linhas = dados;
        var corpo = document.getElementById('linhas');
        corpo.innerHTML = '';
        dados.forEach(function (l, i) {
            var tr = corpo.insertRow();
            [l[3], l[4], l[5], l[7], l[8], l[9] ? 'Sim' : 'Não'].forEach(function (v) { tr.insertCell().textContent = v; });
            tr.insertCell().innerHTML = '<button type="button" onclick="alterar(' + i + ')">Alterar</button> <button type="button" onclick="remover(' + i + ')">Remover</button>';
        });
    }
    function alterar(i) {
        var l = linhas[i];
        formulario.idLinha.value = l[0];
        formulario.idArtigo.value = l[2];
        formulario.qtd.value = l[4];
        formulario.validade.value = l[5];
        formulario.periodoMeses.value = l[7];
        formulario.numeroInicioMes.value = l[8];
        formulario.isMensal.checked = l[9];
    }
    function remover(i) {
        enviar('DeleteArtigosUser', { id: linhas[i][0], idUser: '@grupo', __RequestVerificationToken: formulario.__RequestVerificationToken.value });
    }
    function enviar(accao, valores) {
        var dados = new URLSearchParams(valores || new FormData(formulario));
        ['isMensal', 'isJustificacao', 'isDevolver'].forEach(function (n) { if (!dados.has(n)) dados.append(n, '0'); });
        fetch('@Url.Content("~/Funcionarios/")' + accao, { method: 'POST', body: dados })
            .then(function (r) { return r.json(); })
            .then(function (resposta) { if (resposta.UpdatedData) desenhar(resposta.UpdatedData); else alert(resposta.ErrorMessage); });
    }
    desenhar(@Html.Raw(System.Web.Helpers.Json.Encode(Model.Item2)));
</script>
