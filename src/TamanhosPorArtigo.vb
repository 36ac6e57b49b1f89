''' <summary>
''' Wraps a nested TiposArtigo class that describes a record linking an intIdArtigo value to an
''' intIdTamanho value, each of its four fields being a Detalhes that pairs a Value with display and
''' editing flags. The constructor creates every Detalhes and marks the two link fields as shown,
''' editable, added and required, while intId and bitEliminado are hidden and optional. Detalhes and
''' DetalhesCombo are nested again here, so they are distinct types from the same-named classes in
''' other files.
''' </summary>
Public Class TamanhosPorArtigo
    ''' <summary>
    ''' Reached as TamanhosPorArtigo.TiposArtigo, so it does not clash with the top-level
    ''' TiposArtigo class.
    ''' </summary>
    Class TiposArtigo
        Public Shared prefixo As String = "Tamanhos_Por_Artigo"
        Public Shared nomeShow As String = "Tamanhos por Artigo"


        Public Property intId As Detalhes
        Public Property intIdArtigo As Detalhes
        Public Property intIdTamanho As Detalhes
        Public Property bitEliminado As Detalhes


        Public Sub New()
            Me.intId = New Detalhes()
            intId.VisivelTabelaBackoffice = False
            intId.IsEditavel = False
            intId.ShowName = "ID"
            intId.IsAdicionar = False
            intId.IsRequired = False

            Me.intIdArtigo = New Detalhes()
            intIdArtigo.VisivelTabelaBackoffice = True
            intIdArtigo.IsEditavel = True
            intIdArtigo.ShowName = "Id Artigo"
            intIdArtigo.IsAdicionar = True
            intIdArtigo.IsRequired = True

            Me.intIdTamanho = New Detalhes()
            intIdTamanho.VisivelTabelaBackoffice = True
            intIdTamanho.IsEditavel = True
            intIdTamanho.ShowName = "Id Tamanho"
            intIdTamanho.IsAdicionar = True
            intIdTamanho.IsRequired = True

            ' Unlike in Tamanho, bitEliminado.Value is not set here and stays Nothing.
            Me.bitEliminado = New Detalhes()
            bitEliminado.VisivelTabelaBackoffice = False
            bitEliminado.IsEditavel = False
            bitEliminado.ShowName = "Eliminado"
            bitEliminado.IsAdicionar = False
            bitEliminado.IsRequired = False


        End Sub


        Public Class Detalhes
            Public Property Value As Object
            Public Property VisivelTabelaBackoffice As Boolean
            Public Property IsEditavel As Boolean = True
            Public Property ShowName As String
            Public Property IsAdicionar As Boolean = True
            Public Property IsRequired As Boolean = True
            Public Property IsCombobox As Boolean = False
            Public Property IsImagem As Boolean = False

            Public Property ComboTable As String
            Public Property ComboRowShow As String
            Public Property ComboValue As DetalhesCombo
        End Class

        Public Class DetalhesCombo
            Public Property Id As Integer
            Public Property Value As Object
        End Class

    End Class
End Class
