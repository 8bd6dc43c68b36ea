' Gives a local SQLite database the same read and write calls as AccessoDati, with its own shared
' connection string cs that the first instance resolves. That first construction also runs the
' statements of SchemaLoc.sql through the list overload of ExecuteNonQuery. Each call opens a
' connection for itself, while the nested MassiveExecuteNonQuery holds one open until Chiudi.
' Unlike AccessoDati, the parameterized calls report failure as Nothing or False, and success does
' not depend on affected rows.
Imports System.Data.SQLite
Imports System.Configuration

Public Class AccessoDatiLoc

#Region "Connetione"
    Public Shared cs As String = Nothing
    ''' <summary>
    ''' Acts only while cs is empty, so the schema script normally runs on the first construction
    ''' alone. A configuration string named DataFileNameLoc wins over the ConnectionStringLoc value
    ''' from Imposta.
    ''' </summary>
    Sub New()
        If String.IsNullOrEmpty(cs) Then
            If System.Configuration.ConfigurationManager.ConnectionStrings.Count > 0 AndAlso System.Configuration.ConfigurationManager.ConnectionStrings("DataFileNameLoc") IsNot Nothing Then
                cs = System.Configuration.ConfigurationManager.ConnectionStrings("DataFileNameLoc").ConnectionString
            Else
                cs = Imposta.Item("ConnectionStringLoc")
            End If
            ' A new local file gets its tables from SchemaLoc.sql (CREATE TABLE IF NOT EXISTS).
            Try
                ' Each piece between semicolons runs as a separate statement. The list overload
                ' ignores statement errors, and this Try absorbs a missing or unreadable file, so
                ' the script cannot make construction fail.
                ExecuteNonQuery(New ArrayList(IO.File.ReadAllText("SchemaLoc.sql").Split(";"c)))
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "LeggiDati"
    ''' <summary>
    ''' Optional FillSchema brings keys and constraints. Errors are swallowed, and an empty table
    ''' named TableName is added when nothing loaded, so Tables(0) always exists.
    ''' </summary>
    Public Function LeggiDati(ByVal SQL As String, ByVal WithSchema As Boolean, ByVal TableName As String) As DataSet
        Dim DatiDs As New DataSet
        Using DatiConn = New SQLiteConnection(cs)
            Dim DatiDa As New SQLiteDataAdapter(SQL, DatiConn)
            Try
                If WithSchema Then
                    DatiDa.FillSchema(DatiDs, SchemaType.Source, TableName)
                End If
                DatiDa.Fill(DatiDs, TableName)
            Catch ex As Exception

            Finally
                DatiConn.Close()
            End Try
            If DatiDs.Tables.Count = 0 Then
                DatiDs.Tables.Add(New DataTable(TableName))
            End If
        End Using
        Return DatiDs
    End Function
    Public Function LeggiDati(ByVal SQL As String, ByVal parametri() As SQLiteParameter, ByVal WithSchema As Boolean, ByVal TableName As String) As DataSet
        Dim DatiDs As New DataSet
        Using DatiConn = New SQLiteConnection(cs)
            Using DatiCmd As New SQLiteCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par As SQLiteParameter In parametri
                    ' A parameter is attached only when its name appears, as a substring, in the
                    ' SQL text.
                    If SQL.Contains(par.ParameterName) Then
                        DatiCmd.Parameters.Add(par)
                    End If
                Next
                Dim DatiDa As New SQLiteDataAdapter(DatiCmd)
                Try
                    If WithSchema Then
                        DatiDa.FillSchema(DatiDs, SchemaType.Source, TableName)
                    End If
                    DatiDa.Fill(DatiDs, TableName)
                Catch ex As Exception
                    Try
                        ' Failures of queries mentioning Codici go to the Windows event log; a
                        ' failure to write the entry is itself ignored.
                        If SQL.Contains("Codici") Then
                            System.Diagnostics.EventLog.WriteEntry("Dalvidor.DB", "-LeggiDati-ERRORE-" & vbCrLf & SQL & vbCrLf & parametri.Length & vbCrLf & ex.ToString, EventLogEntryType.Warning)
                        End If
                    Catch
                    End Try
                Finally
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
    Public Function LeggiDati(ByVal SQL As String, ByVal parametri() As SQLiteParameter) As DataSet
        Return LeggiDati(SQL, parametri, False, "Tabella")
    End Function
#End Region

#Region "ExecuteNonQuery"

    ''' <summary>
    ''' Returns True whenever the statement runs without throwing, even if it changes no rows. The
    ''' connection is opened outside the Try, so an open failure reaches the caller.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal SQL As String, ByVal parametri() As IDbDataParameter) As Boolean
        Dim i As Boolean
        Using DatiConn = New SQLiteConnection(cs)
            Using DatiCmd As IDbCommand = New SQLiteCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par As IDbDataParameter In parametri
                    If SQL.Contains(par.ParameterName) Then
                        DatiCmd.Parameters.Add(par)
                    End If
                Next
                DatiConn.Open()
                Try
                    DatiCmd.ExecuteNonQuery()
                    i = True
                Catch ex As Exception
                    i = False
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
    ''' Executes the statements in order on one connection and returns the row count of the last
    ''' successful one, or -1 if none succeeded. For an INSERT of 2 rows followed by a failing
    ''' UPDATE, the result is 2. Errors are dropped silently.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal SQL As ArrayList) As Integer
        Dim ii As Integer = -1
        Using DatiConn = New SQLiteConnection(cs)
            DatiConn.Open()
            For Each q As String In SQL
                Using DatiCmd As IDbCommand = New SQLiteCommand(q, DatiConn)
                    Try
                        ii = DatiCmd.ExecuteNonQuery
                    Catch ex As Exception

                    End Try
                    DatiCmd.Dispose()
                End Using
            Next
            DatiConn.Close()
        End Using
        Return ii
    End Function

#Region "ExecuteScalar"

    ''' <summary>
    ''' On failure returns Nothing, the same as a query that yields no row. Only statements
    ''' mentioning Codici are logged.
    ''' </summary>
    Public Function ExecuteScalar(ByVal SQL As String, ByVal parametri() As IDbDataParameter) As Object
        Dim i As Object = Nothing
        Using DatiConn = New SQLiteConnection(cs)
            Using DatiCmd As SQLiteCommand = New SQLiteCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par As IDbDataParameter In parametri
                    If SQL.Contains(par.ParameterName) Then
                        DatiCmd.Parameters.Add(par)
                    End If
                Next
                DatiConn.Open()
                Try
                    i = DatiCmd.ExecuteScalar
                Catch ex As Exception
                    i = Nothing
                    Try
                        If SQL.Contains("Codici") Then
                            System.Diagnostics.EventLog.WriteEntry("Dalvidor.DB", "-ExecuteScalar-ERRORE-" & vbCrLf & SQL & vbCrLf & parametri.Length & vbCrLf & ex.ToString, EventLogEntryType.Warning)
                        End If
                    Catch
                    End Try
                Finally
                    DatiConn.Close()
                End Try
            End Using
        End Using
        Return i
    End Function

    ''' <summary>
    ''' Nothing here means either an empty result or an error.
    ''' </summary>
    Public Function ExecuteScalar(ByVal SQL As String) As Object
        Dim i As Object = Nothing
        Using DatiConn = New SQLiteConnection(cs)
            Using DatiCmd As SQLiteCommand = New SQLiteCommand(SQL, DatiConn)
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

#End Region

#Region "ExecuteMassiae"
    ''' <summary>
    ''' Keeps one SQLite connection open across calls. It takes AccessoDatiLoc.cs at construction,
    ''' so an AccessoDatiLoc must have resolved it first, and Chiudi must be called to close the
    ''' connection.
    ''' </summary>
    Public Class MassiveExecuteNonQuery

        Private DatiConn As SQLiteConnection
        Public Sub New()
            DatiConn = New SQLiteConnection(AccessoDatiLoc.cs)
            DatiConn.Open()
        End Sub
        ''' <summary>
        ''' Returns True on any execution that does not throw, regardless of rows affected.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal SQL As String, ByVal parametri() As IDbDataParameter) As Boolean
            Using DatiCmd As IDbCommand = New SQLiteCommand(SQL, DatiConn)
                DatiCmd.CommandType = CommandType.Text
                For Each par In parametri
                    If SQL.Contains(par.ParameterName) Then
                        DatiCmd.Parameters.Add(par)
                    End If
                Next
                Try
                    DatiCmd.ExecuteNonQuery()
                    Return True
                Catch ex As Exception
                    Return False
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
