Namespace POSMySQL.POSControl
    Public Class CDBUtil
        ''' <summary>
        ''' Returns a connection that is already open, so the caller owns it and must close it; if
        ''' the "POSMySQL" entry is missing, reading ConnectionString throws.
        ''' </summary>
        Public Function EstablishConnection() As MySql.Data.MySqlClient.MySqlConnection
            Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection(System.Web.Configuration.WebConfigurationManager.ConnectionStrings("POSMySQL").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        Public Function List(ByVal sql As String, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
            Dim tb As New DataTable
            Dim adapter As New MySql.Data.MySqlClient.MySqlDataAdapter(sql, objCnn)
            ' Fill leaves an already open connection, such as one from EstablishConnection, open
            ' afterwards.
            adapter.Fill(tb)
            Return tb
        End Function
    End Class
End Namespace
