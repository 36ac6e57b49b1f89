@Code
    ViewBag.Title = "Home"
End Code
<h2>Backoffice</h2>
<p>Gestão das máquinas de equipamento de trabalho.</p>
