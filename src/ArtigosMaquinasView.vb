''' <summary>
''' Describes a machine-article record as Detalhes objects, one per column, each pairing a Value
''' with display flags and a ShowName label. Every column here is hidden from the backoffice table,
''' read-only and excluded from adding.
''' </summary>
Public Class ArtigosMaquinasView
    Public Property intId As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False, .IsRequired = False}
    Public Property intIdMaquina As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID Maquina", .IsAdicionar = False, .IsRequired = False}
    Public Property intIdArtigo As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID Artigo", .IsAdicionar = False, .IsRequired = False}
    Public Property stringNome As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Nome", .IsAdicionar = False, .IsRequired = False}
    Public Property intIdTamanho As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Id Tamanho", .IsAdicionar = False, .IsRequired = False}
    Public Property strTamanho As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Tamanho", .IsAdicionar = False, .IsRequired = False}
    Public Property intSelecao As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Selecao", .IsAdicionar = False, .IsRequired = False}
    Public Property intQtdMaxPosicao As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Qtd Max", .IsAdicionar = False, .IsRequired = False}
    ''' <summary>
    ''' IsRequired is not set here, so it keeps the Detalhes default of True; Value starts as False.
    ''' </summary>
    Public Property bitEliminado As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .IsAdicionar = False, .Value = False}


    ''' <summary>
    ''' Shared, so there is one value per type, not one per instance.
    ''' </summary>
    Public Shared prefixo As String = "ArtigosMaquina"
    Public Shared nomeShow As String = "Artigos Máquina"

    ''' <summary>
    ''' Nested per class, so this Detalhes and Empresa.Detalhes are distinct types despite identical
    ''' members.
    ''' </summary>
    Public Class Detalhes
        Public Property Value As Object
        Public Property VisivelTabelaBackoffice As Boolean
        ''' <summary>
        ''' IsEditavel, IsAdicionar and IsRequired default to True, so a column that omits them
        ''' becomes editable, addable or required.
        ''' </summary>
        Public Property IsEditavel As Boolean = True
        Public Property ShowName As String
        Public Property IsAdicionar As Boolean = True
        Public Property IsRequired As Boolean = True
        ''' <summary>
        ''' No column here sets IsCombobox or the Combo fields, so they stay False or Nothing.
        ''' </summary>
        Public Property IsCombobox As Boolean = False
        Public Property IsImagem As Boolean = False
        Public Property ComboTable As String
        Public Property ComboRowShow As String
        Public Property ComboValue As DetalhesCombo
    End Class

    ''' <summary>
    ''' Pairs an integer Id with an untyped Value, the shape ComboValue holds.
    ''' </summary>
    Public Class DetalhesCombo
        Public Property Id As Integer
        Public Property Value As Object
    End Class
End Class
