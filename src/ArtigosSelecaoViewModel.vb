''' <summary>
''' Groups three lists, Artigos, machine-selection rows and Tamanhos, all starting as Nothing.
''' </summary>
Public Class ArtigosSelecaoViewModel
    Public Property Artigos As List(Of Artigo)
    Public Property MaquinaSelecao As List(Of ArtigosMaquinasView)
    Public Property Tamanhos As List(Of Tamanho)
End Class
