''' <summary>
''' Reads the promocion rows whose cal_Tipo equals the given tipo into a new DataSet, ordered by
''' cal_Secuencia, over the "Promocion" connection. The tipo is passed as a parameter, and Nothing
''' is sent as an empty string. The connection is closed when the Using block ends.
''' </summary>
Public Class cls_Promocion

    Public Function Lista(ByVal tipo As String) As DataSet
        Dim objData As New DataSet
        Using cn As New Npgsql.NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("Promocion").ConnectionString)
            Dim da As New Npgsql.NpgsqlDataAdapter("SELECT * FROM promocion WHERE cal_Tipo = @tipo ORDER BY cal_Secuencia", cn)
            da.SelectCommand.Parameters.AddWithValue("tipo", If(tipo, ""))
            da.Fill(objData)
        End Using
        Return objData
    End Function

End Class
