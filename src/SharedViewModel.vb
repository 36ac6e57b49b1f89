''' <summary>
''' Groups six fields as DetalhesViewModel objects: id, name, description, image path, article type
''' id and deletion flag. There is no constructor, so every property is Nothing until the caller
''' creates and assigns it.
''' </summary>
Public Class SharedViewModel
    Public Property intId As DetalhesViewModel
    Public Property stringNome As DetalhesViewModel
    Public Property stringDescricao As DetalhesViewModel
    Public Property stringCaminhoImagem As DetalhesViewModel
    Public Property intIdTipoArtigo As DetalhesViewModel
    Public Property bitEliminado As DetalhesViewModel
End Class
''' <summary>
''' Has the same shape as the nested Detalhes types but no IsImagem flag. Unset flags default to
''' editable, addable and required.
''' </summary>
Public Class DetalhesViewModel
    Public Property Value As Object
    Public Property VisivelTabelaBackoffice As Boolean
    Public Property IsEditavel As Boolean = True
    Public Property ShowName As String
    Public Property IsAdicionar As Boolean = True
    Public Property IsRequired As Boolean = True
    Public Property IsCombobox As Boolean = False


    Public Property ComboTable As String
    Public Property ComboRowShow As String
    Public Property ComboValue As DetalhesComboViewModel
End Class

Public Class DetalhesComboViewModel
    Public Property Id As Integer
    Public Property Value As Object
End Class
