''' <summary>
''' Describes a machine record with an id, a code, a name, an IP address, a location reference and a
''' deletion flag, each wrapped in Detalhes metadata. The location field is marked as a combo box
''' that takes its choices from tbl_Locais and shows that table's stringNome column. Any flag the
''' constructor leaves out keeps its Detalhes default.
''' </summary>
Public Class Maquina
    Public Property intId As Detalhes

    Public Property intCodigo As Detalhes

    Public Property stringNome As Detalhes

    Public Property stringIp As Detalhes
    Public Property intIdLocalizacao As Detalhes

    Public Property bitEliminado As Detalhes
    Public Shared prefixo As String = "Maquinas"
    Public Shared nomeShow As String = "Máquinas"

    Public Sub New()
        ' IsRequired is not set here, so it keeps its default of True even though the id is hidden
        ' and not offered on add.
        intId = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False}
        intCodigo = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Código"}
        ' Name and IP start as empty strings rather than Nothing.
        stringNome = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Nome", .Value = ""}
        stringIp = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "IP", .Value = ""}
        ' ComboValue starts as a new DetalhesCombo, so its Id is 0 and its Value is Nothing until
        ' they are assigned.
        intIdLocalizacao = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Localizacao", .IsCombobox = True, .ComboTable = "tbl_Locais", .ComboRowShow = "stringNome", .ComboValue = New DetalhesCombo}
        bitEliminado = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .IsAdicionar = False, .Value = False}

    End Sub
    Public Class Detalhes
        Public Property Value As Object
        Public Property VisivelTabelaBackoffice As Boolean
        Public Property IsEditavel As Boolean = True
        Public Property ShowName As String
        Public Property IsAdicionar As Boolean = True
        Public Property IsRequired As Boolean = True
        Public Property IsImagem As Boolean = False


        Public Property IsCombobox As Boolean = False


        Public Property ComboTable As String
        Public Property ComboRowShow As String
        Public Property ComboValue As DetalhesCombo
    End Class


    Public Class DetalhesCombo
        Public Property Id As Integer
        Public Property Value As Object
    End Class
End Class
