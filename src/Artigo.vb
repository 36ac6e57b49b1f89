''' <summary>
''' Describes an item record as a set of columns, where each property holds a Detalhes object
''' pairing a value with display and edit settings rather than a raw value. Every property is
''' Nothing until the constructor runs, because the constructor is what creates each Detalhes
''' instance. Detalhes defaults make a column editable, addable and required, so the constructor
''' only overrides the settings that differ. The combo column names another table and starts with an
''' empty DetalhesCombo.
''' </summary>
Public Class Artigo
    Public Shared prefixo As String = "Artigos"
    Public Shared nomeShow As String = "Artigos"
    Property intId As Detalhes  'Precisa desta coluan para a tabela
    Property stringNome As Detalhes
    Property stringDescricao As Detalhes
    Property stringCaminhoImagem As Detalhes
    Property intIdTipoArtigo As Detalhes
    Property bitEliminado As Detalhes  'Precisa desta coluan para a tabela
    Property bitJustificacao As Detalhes

    Sub New()
        intId = New Detalhes
        intId.VisivelTabelaBackoffice = False
        intId.IsEditavel = False
        intId.ShowName = "ID"
        intId.IsAdicionar = False
        intId.IsRequired = False

        stringNome = New Detalhes
        stringNome.VisivelTabelaBackoffice = True
        stringNome.IsEditavel = True
        stringNome.ShowName = "Nome"
        stringNome.Value = ""
        stringNome.IsAdicionar = True

        ' Description leaves IsAdicionar and IsRequired at their True defaults, so it is required
        ' even though nothing here marks it so.
        stringDescricao = New Detalhes
        stringDescricao.VisivelTabelaBackoffice = True
        stringDescricao.IsEditavel = True
        stringDescricao.ShowName = "Descricao"
        stringDescricao.Value = ""

        stringCaminhoImagem = New Detalhes
        stringCaminhoImagem.VisivelTabelaBackoffice = True
        stringCaminhoImagem.IsEditavel = True
        stringCaminhoImagem.ShowName = "Imagem"
        stringCaminhoImagem.IsAdicionar = True
        stringCaminhoImagem.Value = ""
        stringCaminhoImagem.IsImagem = True
        ' This is the only column here flagged as an image, and it is explicitly made optional.
        stringCaminhoImagem.IsRequired = False

        intIdTipoArtigo = New Detalhes
        intIdTipoArtigo.VisivelTabelaBackoffice = True
        intIdTipoArtigo.IsEditavel = True
        intIdTipoArtigo.ShowName = "Tipo Artigo"
        intIdTipoArtigo.IsCombobox = True
        intIdTipoArtigo.ComboTable = "tbl_TiposArtigo"
        intIdTipoArtigo.ComboRowShow = "stringNome"
        ' No Value is set for this column, so it starts as Nothing, while its ComboValue starts
        ' with Id 0 and Value Nothing.
        intIdTipoArtigo.ComboValue = New DetalhesCombo

        bitEliminado = New Detalhes
        bitEliminado.VisivelTabelaBackoffice = False
        bitEliminado.IsEditavel = False
        bitEliminado.ShowName = "Eliminado"
        bitEliminado.IsAdicionar = False
        bitEliminado.IsRequired = False
        ' Value is typed Object, so the False stored here is boxed like the strings stored in
        ' other columns.
        bitEliminado.Value = False

        bitJustificacao = New Detalhes
        bitJustificacao.VisivelTabelaBackoffice = False
        bitJustificacao.IsEditavel = False
        bitJustificacao.ShowName = "Requer Justificação"
        bitJustificacao.IsAdicionar = False
        bitJustificacao.IsRequired = False
        bitJustificacao.Value = False
    End Sub

    ''' <summary>
    ''' Value is Object so one class can serve string, integer and boolean columns;
    ''' VisivelTabelaBackoffice has no initializer, so it starts False.
    ''' </summary>
    Public Class Detalhes
        Property Value As Object
        Property VisivelTabelaBackoffice As Boolean
        Property IsEditavel As Boolean = True
        Property ShowName As String
        Property IsAdicionar As Boolean = True
        Property IsRequired As Boolean = True
        Property IsCombobox As Boolean = False
        Property IsImagem As Boolean = False
        Property ComboTable As String
        Property ComboRowShow As String
        Property ComboValue As DetalhesCombo

    End Class
    Public Class DetalhesCombo
        Property Id As Integer
        Property Value As Object
    End Class

End Class
