''' <summary>
''' Classe globale per il controllo dei casting di tipo standard da stringa ad altro
''' evitando eccezioni conseguenti
''' </summary>
Friend Module TypeCheck

    ''' <summary>
    ''' Controlla di rientrare davvero in un valore Integer e lo ok, altrimenti
    '''   rende uno zero
    ''' </summary>
    ''' <param name="val">il valore da convertire</param>
    ''' <returns>l'integer corretto</returns>
    Public Function CNullI(ByVal val As Object) As Integer
        ' Zero is the fallback for Nothing, DBNull and any non-numeric value, so a stored zero and
        ' a missing value look the same to the caller.
        Dim ris As Integer = 0

        If Not val Is Nothing AndAlso Not val Is DBNull.Value AndAlso _
            IsNumeric(val) Then

            ' IsNumeric only checks the format; a number outside the Integer range still makes
            ' CType throw, e.g. "3000000000".
            ris = CType(val, Integer)
        End If

        Return ris

    End Function

    ''' <summary>
    ''' Controlla di rientrare davvero in un valore Long e lo ok, altrimenti
    '''   rende uno zero
    ''' </summary>
    ''' <param name="val">il valore da convertire</param>
    ''' <returns>il long corretto</returns>
    Public Function CNullL(ByVal val As Object) As Long
        Dim ris As Long = 0

        If Not val Is Nothing AndAlso Not val Is DBNull.Value AndAlso _
            IsNumeric(val) Then

            ris = CType(val, Long)
        End If

        Return ris

    End Function

    ''' <summary>
    ''' Controlla di rientrare davvero in un valore decimal e lo ok, altrimenti
    '''   rende uno zero
    ''' </summary>
    ''' <param name="val">il valore da convertire</param>
    ''' <returns>il decimal corretto</returns>
    Public Function CNullD(ByVal val As Object) As Decimal
        Dim ris As Decimal = 0

        If Not val Is Nothing AndAlso Not val Is DBNull.Value AndAlso _
            IsNumeric(val) Then

            ris = CType(val, Decimal)
        End If

        Return ris

    End Function

    ''' <summary>
    ''' Controlla di rientrare davvero in un valore Boolean e lo ok, altrimenti
    '''   rende False
    ''' </summary>
    ''' <param name="val">il valore da convertire</param>
    ''' <returns>il boolean corretto</returns>
    Public Function CNullB(ByVal val As Object) As Boolean
        ' The 0 literal converts to False, which is the fallback value.
        Dim ris As Boolean = 0

        If Not val Is Nothing AndAlso Not val Is DBNull.Value AndAlso _
            IsNumeric(val) Then

            ' Only numeric values get here; CType turns zero into False and any other number into
            ' True, while text such as "True" fails IsNumeric and stays False.
            ris = CType(val, Boolean)
        End If

        Return ris

    End Function

    ''' <summary>
    ''' Controlla di rientrare davvero in un valore String e lo ok, altrimenti
    '''   rende una stringa vuota
    ''' </summary>
    ''' <param name="val">il valore da convertire</param>
    ''' <returns>la stringa corretta</returns>
    Public Function CNullS(ByVal val As Object) As String
        Dim ris As String = String.Empty

        ' There is no format check here; any non-null value is passed to CType.
        If Not val Is Nothing AndAlso Not val Is DBNull.Value Then

            ris = CType(val, String)
        End If

        Return ris

    End Function

End Module
