Public Class Globals
    ''' <summary>
    ''' Shared, so there is one value per process. It also names the per-taxpayer log folder.
    ''' </summary>
    Public Shared cpfCnpj As String
    'Definição de global de conexão para trabalhar com proxy
    Public Shared proxy As System.Net.WebProxy = Nothing
End Class
