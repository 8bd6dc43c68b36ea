''' <summary>
''' Serializable value carrying a type tag, a title and an untyped payload; the payload must also be
''' serializable to cross remoting.
''' </summary>
<System.Serializable()> Public Structure MessageStruct
    Public type As String
    Public Title As String
    Public message As Object
    Public Sub New(ByVal _type As String, ByVal _Title As String, ByVal _message As Object)
        type = _type
        Title = _Title
        message = _message
    End Sub
End Structure
