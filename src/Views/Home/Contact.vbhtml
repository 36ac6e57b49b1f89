@Code
    ViewBag.Title = "Contact"
End Code
<h2>@ViewBag.Title</h2>
<h3>@ViewData("Message")</h3>
