@Code
    ViewBag.Title = "Erro"
End Code
<h2>Erro</h2>
<p>Ocorreu um erro ao processar o pedido.</p>
