' Wraps SQL Server access behind the shared connection string cs, which the first constructed
' instance resolves and every later call reuses. Each read or write method opens its own
' connection for a single call and disposes it. The nested MassiveExecuteNonQuery instead keeps
' one connection open across many statements until Chiudi. Failures are mostly absorbed: reads
' still return a table, writes return False or an earlier count, and the parameterized scalar call
' hands back the exception object.
Imports System.Data.SqlClient
Imports System.Configuration

Public Class AccessoDati

#Region "Connetione"
    ''' <summary>
    ''' Shared by every instance and by MassiveExecuteNonQuery. Once it is set, the constructor
    ''' stops looking it up.
    ''' </summary>
    Public Shared cs As String = Nothing
    Public Shared viaHTTP As Boolean = False
    ''' <summary>
    ''' Runs the query through a throwaway adapter and reports whether Fill completed. Any exception
    ''' inside Fill, from opening the connection or from the SQL, yields False. The rows read are
    ''' discarded.
    ''' </summary>
    Public Shared Function TestConnect(ByVal sql As String) As Boolean
        Dim ds As New DataSet
        Dim c As Boolean = True
        Using cn = New SqlConnection(cs)
            Dim da As SqlDataAdapter
            da = New SqlDataAdapter(sql, cn)
            Try
                da.Fill(ds)
            Catch ex As Exception
                c = False
            End Try
        End Using
        Return c
    End Function
    ''' <summary>
    ''' Resolves the connection string only while cs is empty, so a value assigned to cs beforehand
    ''' is kept. A configuration string named DataFileName takes priority; otherwise the value comes
    ''' from Imposta under ConnectionString.
    ''' </summary>
    Sub New()
        If String.IsNullOrEmpty(cs) Then
            If System.Configuration.ConfigurationManager.ConnectionStrings.Count > 0 AndAlso System.Configuration.ConfigurationManager.ConnectionStrings("DataFileName") IsNot Nothing Then
                cs = System.Configuration.ConfigurationManager.ConnectionStrings("DataFileName").ConnectionString
            Else
                cs = Imposta.Item("ConnectionString")
            End If
        End If
    End Sub
#End Region

#Region "Lettura Schema tabelle"
    ''' <summary>
    ''' FillSchema reads only the columns and key information of TableName, so the DataSet has no
    ''' rows. If the read fails it comes back with no tables, unlike LeggiDati, which always adds
    ''' one.
    ''' </summary>
    Public Function LeggiSchema(ByVal TableName As String) As DataSet
        Dim DatiDs As New DataSet
        Using DatiConn = New SqlConnection(cs)
            Dim Q As String = "SELECT * From " & TableName
            Dim DatiCmd As New SqlDataAdapter(Q, DatiConn)
            Try
                DatiCmd.FillSchema(DatiDs, SchemaType.Source, TableName)
            Catch ex As Exception

            Finally
                DatiConn.Close()
            End Try
        End Using
        Return DatiDs
    End Function
#End Region

#Region "LeggiDati"

    ''' <summary>
    ''' When WithSchema is True, FillSchema runs first so the table carries the source's primary key
    ''' and constraints before Fill adds rows. Errors are swallowed, leaving whatever was loaded.
    ''' </summary>
    Public Function LeggiDati(ByVal SQL As String, ByVal WithSchema As Boolean, ByVal TableName As String) As DataSet
        Dim DatiDs As New DataSet
        Using DatiConn = New SqlConnection(cs)
            Dim DatiCmd As New SqlDataAdapter(SQL, DatiConn)
            Try
                If WithSchema Then
                    DatiCmd.FillSchema(DatiDs, SchemaType.Source, TableName)
                End If
                DatiCmd.Fill(DatiDs, TableName)
            Catch ex As Exception

            Finally
                DatiConn.Close()
            End Try
            ' Ensures callers can read Tables(0) under the requested name even when the query
            ' failed before a table was created.
            If DatiDs.Tables.Count = 0 Then
                DatiDs.Tables.Add(New DataTable(TableName))
            End If
        End Using
        Return DatiDs
    End Function
    Public Function LeggiDati(ByVal SQL As String, ByVal parametri() As SqlParameter, ByVal WithSchema As Boolean, ByVal TableName As String) As DataSet
        Dim DatiDs As New DataSet
        Using DatiConn = New SqlConnection(cs)
            Using DatiCmd As New SqlCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par As SqlParameter In parametri
                    ' Only parameters whose names occur in the SQL text are attached, so one array
                    ' can serve several statements. The test is a plain substring match.
                    If SQL.Contains(par.ParameterName) Then
                        DatiCmd.Parameters.Add(par)
                    End If
                Next
                Dim DatiDa As New SqlDataAdapter(DatiCmd)
                Try
                    If WithSchema Then
                        DatiDa.FillSchema(DatiDs, SchemaType.Source, TableName)
                    End If
                    DatiDa.Fill(DatiDs, TableName)
                Catch ex As Exception
                    Try
                        ' Only failures of statements mentioning Codici are logged, with the SQL,
                        ' the parameter count and the exception. The empty inner Catch keeps a
                        ' logging failure from escaping.
                        If SQL.Contains("Codici") Then
                            System.Diagnostics.EventLog.WriteEntry("Dalvidor.DB", "-LeggiDati-ERRORE-" & vbCrLf & SQL & vbCrLf & parametri.Length & vbCrLf & ex.ToString, EventLogEntryType.Warning)
                        End If
                    Catch
                    End Try
                Finally
                    ' Detaches the caller's parameter objects, because an SqlParameter still owned
                    ' by one collection cannot be added to another command. Callers that reuse
                    ' their array rely on this.
                    DatiCmd.Parameters.Clear()
                End Try
                If DatiDs.Tables.Count = 0 Then
                    DatiDs.Tables.Add(New DataTable(TableName))
                End If
            End Using
        End Using
        Return DatiDs
    End Function
    Public Function LeggiDati(ByVal SQL As String) As DataSet
        Return LeggiDati(SQL, False, "Tabella")
    End Function
    Public Function LeggiDati(ByVal SQL As String, ByVal parametri() As SqlParameter) As DataSet
        Return LeggiDati(SQL, parametri, False, "Tabella")
    End Function
#End Region

#Region "ExecuteNonQuery"

    ''' <summary>
    ''' Returns True only when at least one row is affected, so an UPDATE that matches nothing gives
    ''' False, just like an error. Nothing entries are skipped. Open sits outside the Try, so a
    ''' connection failure reaches the caller.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal SQL As String, ByVal parametri() As IDbDataParameter) As Boolean
        Dim i = False
        Using DatiConn = New SqlConnection(cs)
            Using DatiCmd As IDbCommand = New SqlCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par In parametri
                    If par IsNot Nothing Then
                        If SQL.Contains(par.ParameterName) Then
                            DatiCmd.Parameters.Add(par)
                        End If
                    End If
                Next
                DatiConn.Open()
                Try
                    i = DatiCmd.ExecuteNonQuery > 0
                Catch ex As Exception
                    i = False
                Finally
                    DatiCmd.Parameters.Clear()
                End Try
                DatiConn.Close()
            End Using
        End Using
        Return i
    End Function
    Public Function ExecuteNonQuery(ByVal SQL As String) As Integer
        Return ExecuteNonQuery(New ArrayList(New String() {SQL}))
    End Function
    ''' <summary>
    ''' Runs the statements in order on one connection and returns the row count of the last one
    ''' that succeeded, or -1 if none did. For example, an UPDATE touching 3 rows followed by a
    ''' failing DELETE returns 3. Each failure is passed to ShowInLog and does not stop the rest.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal SQL As ArrayList) As Integer
        Dim ii As Integer = -1
        Using DatiConn = New SqlConnection(cs)
            DatiConn.Open()
            For Each q As String In SQL
                Using DatiCmd As IDbCommand = New SqlCommand(q, DatiConn)
                    Try
                        ii = DatiCmd.ExecuteNonQuery
                    Catch ex As Exception
                        ShowInLog("Errore in ExecuteNonQuery", ex, "Sistema", "Recordia")
                    End Try
                    DatiCmd.Dispose()
                End Using
            Next
            DatiConn.Close()
        End Using
        Return ii
    End Function
#End Region

#Region "ExecuteScalar"

    ''' <summary>
    ''' On failure the Exception object itself is returned, so callers must check the result's type
    ''' before using it as a value.
    ''' </summary>
    Public Function ExecuteScalar(ByVal SQL As String, ByVal parametri() As IDbDataParameter) As Object
        Dim i As Object = Nothing
        Using DatiConn = New SqlConnection(cs)
            Using DatiCmd As SqlCommand = New SqlCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par In parametri
                    If par IsNot Nothing Then
                        If SQL.Contains(par.ParameterName) Then
                            DatiCmd.Parameters.Add(par)
                        End If
                    End If
                Next
                DatiConn.Open()
                Try
                    i = DatiCmd.ExecuteScalar
                Catch ex As Exception
                    i = ex
                Finally
                    DatiCmd.Parameters.Clear()
                    DatiConn.Close()
                End Try
            End Using
        End Using
        Return i
    End Function

    ''' <summary>
    ''' Returns Nothing both for an empty result and for any error, so the two cannot be told apart.
    ''' </summary>
    Public Function ExecuteScalar(ByVal SQL As String) As Object
        Dim i As Object = Nothing
        Using DatiConn = New SqlConnection(cs)
            Using DatiCmd As SqlCommand = New SqlCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                DatiConn.Open()
                Try
                    i = DatiCmd.ExecuteScalar
                Catch ex As Exception
                    i = Nothing
                Finally
                    DatiConn.Close()
                End Try
            End Using
        End Using
        Return i
    End Function

#End Region

#Region "ExecuteMassiae"
    ''' <summary>
    ''' Holds one open connection for a series of statements. It reads AccessoDati.cs at
    ''' construction, so cs must already be resolved, and Chiudi must be called to release the
    ''' connection.
    ''' </summary>
    Public Class MassiveExecuteNonQuery

        Private DatiConn As SqlConnection
        Public Sub New()
            DatiConn = New SqlConnection(AccessoDati.cs)
            DatiConn.Open()
        End Sub
        ''' <summary>
        ''' Returns True whenever execution does not throw, whatever the affected row count.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal SQL As String, ByVal parametri() As IDbDataParameter) As Boolean
            Using DatiCmd As IDbCommand = New SqlCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par In parametri
                    If par IsNot Nothing Then
                        If SQL.Contains(par.ParameterName) Then
                            DatiCmd.Parameters.Add(par)
                        End If
                    End If
                Next
                Try
                    DatiCmd.ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    Return False
                Finally
                    DatiCmd.Parameters.Clear()
                End Try
            End Using
        End Function

        Public Sub Chiudi()
            DatiConn.Close()
            DatiConn.Dispose()
        End Sub
    End Class
#End Region ' ExecuteMassiae

End Class
