''' <summary>
''' Serializable log data with two constructors whose defaults differ. The message form defaults to
''' WriteLog False and Information. The exception form joins Message, Source and StackTrace on
''' separate lines and defaults to WriteLog True and Error. For example, New LogErrEventArgs(ex,
''' "Load") gives WriteLog True and Tipo Error. All values are fixed at construction, and passing
''' Nothing as the exception throws when ex.Message is read.
''' </summary>
<System.Serializable()> Public Class LogErrEventArgs
    Inherits EventArgs
    Dim _msg As String
    Dim _functionName As String
    Dim _writelog As Boolean
    Dim _tipo As System.Diagnostics.EventLogEntryType
    Public Sub New(ByVal FunctionName As String, ByVal msg As String, Optional ByVal writelog As Boolean = False, Optional ByVal tipo As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information)
        _msg = msg
        _functionName = FunctionName
        _writelog = writelog
        _tipo = tipo
    End Sub

    Public Sub New(ByVal ex As Exception, ByVal FunctionName As String, Optional ByVal writelog As Boolean = True, Optional ByVal tipo As System.Diagnostics.EventLogEntryType = EventLogEntryType.Error)
        _msg = ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace
        _functionName = FunctionName
        _writelog = writelog
        _tipo = tipo
    End Sub

    ReadOnly Property FunctionName() As String
        Get
            Return _functionName
        End Get
    End Property

    ReadOnly Property MSG() As String
        Get
            Return _msg
        End Get
    End Property

    ReadOnly Property WriteLog() As Boolean
        Get
            Return _writelog
        End Get
    End Property

    ReadOnly Property Tipo() As System.Diagnostics.EventLogEntryType
        Get
            Return _tipo
        End Get
    End Property

End Class
