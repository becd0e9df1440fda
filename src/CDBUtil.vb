Namespace POSControl
    Public Class CDBUtil

        ''' <summary>
        ''' Each call opens a new connection from the "Inventory" connection string, and the caller
        ''' must close it.
        ''' </summary>
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("Inventory").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

    End Class
End Namespace
