@Code
    ViewBag.Title = "About"
End Code
<h2>@ViewBag.Title</h2>
<h3>@ViewData("Message")</h3>
