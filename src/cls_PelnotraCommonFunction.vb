''' <summary>
''' CRMシステム全体で共通の関数群: the CRM database (Microsoft SQL Server) and the conversion of stored dates.
''' </summary>
Public Class cls_PelnotraCommonFunction

    Public Property ConectionString() As String

    ''' <summary>
    ''' The rows of one query in a table of that name; Nothing when the query fails.
    ''' </summary>
    Public Function GetQueryDataSet(ByVal strSQL As String, ByVal strTableName As String) As DataSet
        Dim ds As New DataSet
        Try
            Using da As New SqlClient.SqlDataAdapter(strSQL, ConectionString)
                da.Fill(ds, strTableName)
            End Using
            Return ds
        Catch ex As Exception
            ds.Dispose()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs a statement batch; False when it fails.
    ''' </summary>
    Public Function ExecQuery(ByVal strSQL As String) As Boolean
        Try
            Using cn As New SqlClient.SqlConnection(ConectionString), cmd As New SqlClient.SqlCommand(strSQL, cn)
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A date stored as a yyyyMMdd number, for example 20061015, as "2006/10/15"; anything else gives "".
    ''' </summary>
    Public Function LongToDate(ByVal strValue As String) As String
        Dim dtm As DateTime
        If DateTime.TryParseExact(strValue, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, dtm) Then
            Return dtm.ToString("yyyy/MM/dd")
        End If
        Return ""
    End Function

End Class
