''' <summary>
''' Describes a record of eight columns, each held in a Detalhes object, with the same pattern as
''' the item class. It declares its own nested Detalhes and DetalhesCombo, identical in members and
''' defaults to those inside Artigo but separate types, so an instance of one cannot be assigned to
''' a property of the other. The constructor creates every column and sets visibility, editing,
''' adding and requirement to False on each one, so no column keeps a True default. No Value is set,
''' so every Value starts as Nothing.
''' </summary>
Public Class ArtigosMaquina
    ''' <summary>
    ''' These are Shared, so one value belongs to the type and is read without an instance.
    ''' </summary>
    Public Shared prefixo As String = "ArtigosMaquina"
    Public Shared nomeShow As String = "Artigos Máquina"
    Property intId As Detalhes  'Precisa desta coluan para a tabela
    Property intIdMaquina As Detalhes  'Precisa desta coluan para a tabela
    Property intIdArtigo As Detalhes  'Precisa desta coluan para a tabela
    Property intIdTamanho As Detalhes  'Precisa desta coluan para a tabela
    Property intIdTamanhoArtigo As Detalhes  'Precisa desta coluan para a tabela
    Property intSelecao As Detalhes  'Precisa desta coluan para a tabela
    Property intQtdMaxPosicao As Detalhes  'Precisa desta coluan para a tabela
    Property bitEliminado As Detalhes  'Precisa desta coluan para a tabela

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
        ''' <summary>
        ''' The constructor never creates a ComboValue here, so it stays Nothing for every column of
        ''' this class.
        ''' </summary>
        Property ComboValue As DetalhesCombo

    End Class
    Public Class DetalhesCombo
        Property Id As Integer
        Property Value As Object
    End Class

    ''' <summary>
    ''' All eight properties are Nothing until this constructor runs. IsCombobox and IsImagem stay
    ''' at their False defaults, so every flag ends up False.
    ''' </summary>
    Sub New()
        intId = New Detalhes
        intId.VisivelTabelaBackoffice = False
        intId.IsEditavel = False
        intId.ShowName = "ID"
        intId.IsAdicionar = False
        intId.IsRequired = False
        '----
        intIdMaquina = New Detalhes
        intIdMaquina.VisivelTabelaBackoffice = False
        intIdMaquina.IsEditavel = False
        intIdMaquina.ShowName = "ID Maquina"
        intIdMaquina.IsAdicionar = False
        intIdMaquina.IsRequired = False
        '----
        intIdArtigo = New Detalhes
        intIdArtigo.VisivelTabelaBackoffice = False
        intIdArtigo.IsEditavel = False
        intIdArtigo.ShowName = "ID Artigo"
        intIdArtigo.IsAdicionar = False
        intIdArtigo.IsRequired = False
        '----
        intIdTamanho = New Detalhes
        intIdTamanho.VisivelTabelaBackoffice = False
        intIdTamanho.IsEditavel = False
        intIdTamanho.ShowName = "ID Tamanho"
        intIdTamanho.IsAdicionar = False
        intIdTamanho.IsRequired = False
        '----
        intIdTamanhoArtigo = New Detalhes
        intIdTamanhoArtigo.VisivelTabelaBackoffice = False
        intIdTamanhoArtigo.IsEditavel = False
        intIdTamanhoArtigo.ShowName = "ID TamanhoArtigo"
        intIdTamanhoArtigo.IsAdicionar = False
        intIdTamanhoArtigo.IsRequired = False
        '----
        intSelecao = New Detalhes
        intSelecao.VisivelTabelaBackoffice = False
        intSelecao.IsEditavel = False
        intSelecao.ShowName = "Selecao"
        intSelecao.IsAdicionar = False
        intSelecao.IsRequired = False
        '----
        intQtdMaxPosicao = New Detalhes
        intQtdMaxPosicao.VisivelTabelaBackoffice = False
        intQtdMaxPosicao.IsEditavel = False
        intQtdMaxPosicao.ShowName = "Qtd Máxima"
        intQtdMaxPosicao.IsAdicionar = False
        intQtdMaxPosicao.IsRequired = False
        '----
        bitEliminado = New Detalhes
        bitEliminado.VisivelTabelaBackoffice = False
        bitEliminado.IsEditavel = False
        bitEliminado.ShowName = "Eliminado"
        bitEliminado.IsAdicionar = False
        bitEliminado.IsRequired = False
    End Sub
End Class
