Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl

    ''' <summary>
    ''' Database access: the connection named "POSConnection" in web.config (App.config for the tests).
    ''' Values of new SQL are handed in as parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Public Class CDBUtil

        Public Function EstablishConnection() As MySqlConnection
            Dim cnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSConnection").ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        Public Function List(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using cmd As MySqlCommand = NewCommand(sql, cnn, values)
                Using adapter As New MySqlDataAdapter(cmd)
                    adapter.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        Public Function sqlExecute(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal ParamArray values() As Object) As Integer
            Using cmd As MySqlCommand = NewCommand(sql, cnn, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function NewCommand(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal values() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, cnn)
            For index As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & index, If(values(index), DBNull.Value))
            Next
            Return cmd
        End Function
    End Class

    ''' <summary>
    ''' .NET number formats of currency and material quantities.
    ''' </summary>
    Public Class FormatClass
        Public CurrencyFormat As String = "#,##0.00"
        Public MaterialQtyFormat As String = "#,##0.00"
    End Class

    Public Class UtilityFunction

        ''' <summary>
        ''' Fill the formats of a language from the table formatsetting.
        ''' </summary>
        Public Sub FormatParam(ByVal formatObject As FormatClass, ByVal langID As Integer, ByVal cnn As MySqlConnection)
            Dim dt As DataTable = New CDBUtil().List("SELECT CurrencyFormat, MaterialQtyFormat FROM formatsetting WHERE LangID=@p0", cnn, langID)
            If dt.Rows.Count > 0 Then
                formatObject.CurrencyFormat = CStr(dt.Rows(0)("CurrencyFormat"))
                formatObject.MaterialQtyFormat = CStr(dt.Rows(0)("MaterialQtyFormat"))
            End If
        End Sub
    End Class

End Namespace
