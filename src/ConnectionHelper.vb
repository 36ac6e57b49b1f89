Imports Microsoft.Win32

Public Class ConnectionHelper
    ''' <summary>
    ''' Starts from built-in defaults and replaces each of the four parts with its registry value
    ''' under HKEY_LOCAL_MACHINE, but only when that value is non-empty.
    ''' </summary>
    Public Shared Function GetConnectionString() As String
        Dim dataSource As String = "sqlserver.example\SQLINSTANCE"
        Dim initialCatalog As String = "BackofficeDb"
        Dim userId As String = ""
        Dim password As String = ""

        Dim chave As String = "SOFTWARE\BackofficeValdevioVending"
        Dim valor As String = GetRegistryValue(chave, "DataSource")
        ' GetRegistryValue returns an empty string for a missing key or value, so an entry that is
        ' absent or empty keeps the default.
        If valor <> "" Then dataSource = valor
        valor = GetRegistryValue(chave, "InitialCatalog")
        If valor <> "" Then initialCatalog = valor
        valor = GetRegistryValue(chave, "UserId")
        If valor <> "" Then userId = valor
        valor = GetRegistryValue(chave, "Password")
        If valor <> "" Then password = valor

        'get connection string
        Return String.Format("Data Source={0};Initial Catalog={1};User ID={2};Password={3};", dataSource, initialCatalog, userId, password)
    End Function


    ''' <summary>
    ''' Opens the key read-only from HKEY_LOCAL_MACHINE and returns the value's ToString text; the
    ''' Using block disposes the key on every return path.
    ''' </summary>
    Private Shared Function GetRegistryValue(keyPath As String, valueName As String) As String
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(keyPath)
            If key IsNot Nothing Then
                Dim value As Object = key.GetValue(valueName)

                If value IsNot Nothing Then
                    Return value.ToString()
                End If
            End If
        End Using

        ' Retorna uma string vazia se a chave ou o valor não forem encontrados
        Return String.Empty
    End Function
End Class
