Imports System.Data.Common

Module DBFunctions
    ''' <summary>
    ''' The ADO.NET provider's invariant name (e.g. System.Data.Odbc) and its connection string, as
    ''' Para2Var reads them from the launch tag.
    ''' </summary>
    Public dsnCompType, dsnCompStr As String
    Public sServerUid As String = "dbo"
    Public sRelDTTM As String

    ' Set between BeginTran and EndTran: exec_sql then runs on its connection, in this transaction.
    Private tranObj As DbTransaction

    Private Function OpenConnection(ByVal m_type As String, ByVal m_str As String) As DbConnection
        OpenConnection = DbProviderFactories.GetFactory(m_type).CreateConnection()
        OpenConnection.ConnectionString = m_str
        OpenConnection.Open()
    End Function

    Private Function OpenCommand(ByVal m_type As String, ByVal m_str As String, ByVal m_query As String, ByVal m_values() As Object) As DbCommand
        Dim con As DbConnection
        If tranObj Is Nothing Then con = OpenConnection(m_type, m_str) Else con = tranObj.Connection
        Dim cmd As DbCommand = con.CreateCommand()
        cmd.Transaction = tranObj
        cmd.CommandText = m_query
        ' Values are bound in order to the "?" markers of the query.
        For Each v In m_values
            Dim p As DbParameter = cmd.CreateParameter()
            p.Value = v
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns the rows of the query. When it fails, an empty table comes back and the message
    ''' stays in sErrMessage.
    ''' </summary>
    Public Function getdata(ByVal m_type As String, ByVal m_str As String, ByVal m_query As String, ByVal ParamArray m_values() As Object) As DataTable
        getdata = New DataTable
        sErrMessage = ""
        Try
            Using cmd As DbCommand = OpenCommand(m_type, m_str, m_query, m_values)
                Using da As DbDataAdapter = DbProviderFactories.GetFactory(m_type).CreateDataAdapter()
                    da.SelectCommand = cmd
                    da.Fill(getdata)
                End Using
                If tranObj Is Nothing Then cmd.Connection.Close()
            End Using
        Catch ex As Exception
            sErrMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Runs the statement (or a ";"-separated batch); returns "" or the error message.
    ''' </summary>
    Public Function exec_sql(ByVal m_type As String, ByVal m_str As String, ByVal m_query As String, ByVal ParamArray m_values() As Object) As String
        exec_sql = ""
        Try
            Using cmd As DbCommand = OpenCommand(m_type, m_str, m_query, m_values)
                cmd.ExecuteNonQuery()
                If tranObj Is Nothing Then cmd.Connection.Close()
            End Using
        Catch ex As Exception
            exec_sql = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Starts a transaction that the exec_sql calls join until EndTran. When it cannot start,
    ''' the calls open their own connections and report the error themselves.
    ''' </summary>
    Public Sub BeginTran(ByVal m_type As String, ByVal m_str As String)
        Try
            tranObj = OpenConnection(m_type, m_str).BeginTransaction()
        Catch ex As Exception
            tranObj = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Commits when m_error is empty, else rolls back; returns m_error, or the commit's error.
    ''' </summary>
    Public Function EndTran(ByVal m_error As String) As String
        EndTran = m_error
        If tranObj Is Nothing Then Exit Function
        Dim con As DbConnection = tranObj.Connection
        Try
            If Len(Trim(m_error)) <= 0 Then tranObj.Commit() Else tranObj.Rollback()
        Catch ex As Exception
            EndTran = ex.Message
        End Try
        con.Close()
        tranObj = Nothing
    End Function

    ''' <summary>
    ''' The first value of the query as text, "" when there is none.
    ''' </summary>
    Public Function getitem(ByVal m_type As String, ByVal m_str As String, ByVal m_query As String) As String
        Dim dt As DataTable = getdata(m_type, m_str, m_query)
        If dt.Rows.Count < 1 OrElse dt.Columns.Count < 1 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
        Return CStr(dt.Rows(0)(0))
    End Function

    Public Function check_tranexist(ByVal m_type As String, ByVal m_str As String, ByVal m_table As String, ByVal m_condition As String) As Boolean
        Return getdata(m_type, m_str, "select 1 from " & m_table & " where " & m_condition).Rows.Count > 0
    End Function

    ''' <summary>
    ''' The text between the open and close tags of the launch tag, "" when absent.
    ''' </summary>
    Public Function GetElement(ByVal s_formtag As String, ByVal s_open As String, ByVal s_close As String) As String
        Dim i As Integer = InStr(s_formtag & "", s_open)
        If i <= 0 Then Return ""
        Dim j As Integer = InStr(i + Len(s_open), s_formtag, s_close)
        If j <= 0 Then Return ""
        Return Mid(s_formtag, i + Len(s_open), j - i - Len(s_open))
    End Function

    ''' <summary>
    ''' The launch tag carries the password Base64-encoded; empty stays empty.
    ''' </summary>
    Public Function DecText(ByVal s_text As String) As String
        If Len(s_text) = 0 Then Return ""
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(s_text))
    End Function

    Public Function calcDiv(ByVal m_value As Double, ByVal m_divisor As Double) As Double
        If m_divisor = 0 Then Return 0
        Return m_value / m_divisor
    End Function
End Module
