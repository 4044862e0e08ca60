' 数据访问公用函数：页面直接调用的连接串、查询和执行语句
Public Module shopdata

    '数据库连接串，取自 web.config 的 appSettings
    Public ReadOnly Property sqlstring() As String
        Get
            Return System.Configuration.ConfigurationManager.AppSettings("sqlstring")
        End Get
    End Property

    '把值放进单引号字符串时，单引号加倍
    Function toSQL(ByVal str As String) As String
        Return Replace(str, "'", "''")
    End Function

    ''' <summary>
    ''' Runs strSQL unchanged through an adapter that opens and closes its own connection from
    ''' sqlstring, and fills a single table, tableName, inside a new DataSet named dsName.
    ''' </summary>
    Function CreateDataSet(ByVal strSQL As String, ByVal dsName As String, ByVal tableName As String) As DataSet
        Dim ds As New DataSet(dsName)
        Dim da As New SqlClient.SqlDataAdapter(strSQL, sqlstring)
        da.Fill(ds, tableName)
        Return ds
    End Function

    ''' <summary>
    ''' The DataSet name is fixed to shopseil.
    ''' </summary>
    Function CreateDataSetshop(ByVal strSQL As String, ByVal tableName As String) As DataSet
        Return CreateDataSet(strSQL, "shopseil", tableName)
    End Function

    ''' <summary>
    ''' Each call opens a fresh connection and returns ExecuteNonQuery's affected-row count; the
    ''' Using closes the connection even though Return leaves from inside it.
    ''' </summary>
    Function ExecuteSQL(ByVal strSQL As String) As Integer
        Using conn As New SqlClient.SqlConnection(sqlstring)
            conn.Open()
            Return New SqlClient.SqlCommand(strSQL, conn).ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' DelCreate, UpdataCreate and insertCreate all forward to ExecuteSQL, so the name does not
    ''' limit what kind of statement runs.
    ''' </summary>
    Function DelCreate(ByVal strSQL As String) As Integer
        Return ExecuteSQL(strSQL)
    End Function

    Function UpdataCreate(ByVal strSQL As String) As Integer
        Return ExecuteSQL(strSQL)
    End Function

    Function insertCreate(ByVal strSQL As String) As Integer
        Return ExecuteSQL(strSQL)
    End Function

End Module
