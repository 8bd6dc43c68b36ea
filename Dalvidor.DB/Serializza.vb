''' <summary>
''' Converts a non-generic dictionary to and from XML by copying each key/value pair into a list of
''' Entry objects, since XmlSerializer works on that list rather than on the dictionary itself. The
''' Serialize overloads write the list to a TextWriter or a Stream. The Deserialize overloads read
''' the same list shape back and refill the caller's dictionary in place.
''' </summary>
Public Class Serializza

    ''' <summary>
    ''' Serialize XML
    ''' </summary>
    Shared Sub Serialize(ByVal writer As System.IO.TextWriter, ByVal dictionary As System.Collections.IDictionary)


        ' Capacity is preset to the dictionary's count, and pairs are copied in whatever order the
        ' dictionary enumerates its keys.
        Dim entries As List(Of Entry) = New List(Of Entry)(dictionary.Count)
        Dim key As Object
        For Each key In dictionary.Keys
            entries.Add(New Entry(key, dictionary(key)))
        Next key

        Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Entry)))
        xs.Serialize(writer, entries)

    End Sub

    Shared Sub Serialize(ByVal streamW As System.IO.Stream, ByVal dictionary As System.Collections.IDictionary)

        Dim entries As List(Of Entry) = New List(Of Entry)(dictionary.Count)
        Dim key As Object
        For Each key In dictionary.Keys
            entries.Add(New Entry(key, dictionary(key)))
        Next key

        Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Entry)))
        xs.Serialize(streamW, entries)

    End Sub


    ''' <summary>
    ''' Deserialize XML
    ''' </summary>
    Shared Sub Deserialize(ByVal reader As System.IO.TextReader, ByVal dictionary As System.Collections.IDictionary)

        ' Clearing happens before reading, so if deserialization throws, the dictionary is left
        ' empty.
        dictionary.Clear()
        Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Entry)))
        Dim entries As List(Of Entry) = CType(xs.Deserialize(reader), List(Of Entry))
        Dim e As Entry
        For Each e In entries
            ' Indexer assignment rather than Add means a key repeated in the XML keeps its last
            ' value instead of throwing.
            dictionary(e.Key) = e.Value
        Next e

    End Sub

    Shared Sub Deserialize(ByVal streamR As System.IO.Stream, ByVal dictionary As System.Collections.IDictionary)

        dictionary.Clear()
        Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Entry)))
        Dim entries As List(Of Entry) = CType(xs.Deserialize(streamR), List(Of Entry))
        Dim e As Entry
        For Each e In entries
            dictionary(e.Key) = e.Value
        Next e

    End Sub
End Class

''' <summary>
''' XmlSerializer needs the public parameterless constructor and public fields to create and fill
''' each pair.
''' </summary>
Public Class Entry

    Public Key As Object
    Public Value As Object

    Sub New()
    End Sub

    Sub New(ByVal _key As Object, ByVal _value As Object)
        Key = _key
        Value = _value
    End Sub

End Class
