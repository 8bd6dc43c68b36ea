' A SortedList that also keeps an insertion-position index. idxkeys maps a position to a key, so
' Cam(index) can fetch a value by its position while the base list stays sorted by key. Add, the
' Item setter, Remove and Clear each update both the base list and idxkeys.
Imports System
Imports System.Collections
Public Class SortedListEx
    Inherits SortedList

    ''' <summary>
    ''' Takes two steps: the position is looked up in idxkeys to get a key, and that key is looked
    ''' up in the sorted list. The result is converted to ICameraIP.
    ''' </summary>
    Public Function Cam(ByVal index As Integer) As ICameraIP
        Return Me(idxkeys.Item(index))
    End Function

    ''' <summary>
    ''' Maps an Integer position to a key of the sorted list.
    ''' </summary>
    Private idxkeys As New Hashtable

    Public Overrides Sub Add(ByVal key As Object, ByVal value As Object)

        ' After this call Count already includes the new entry. So the first Add stores position 0
        ' and the third stores position 2.
        MyBase.Add(key, value)

        ' The new key takes the last position. Later insertions do not renumber
        ' earlier positions.
        idxkeys.Item(Count - 1) = key


    End Sub

    ''' <summary>
    ''' Points a position at a different key, with no check that the key is in the list.
    ''' </summary>
    Public Sub ChangeIdx(ByVal index As Integer, ByVal key As Integer)
        idxkeys.Item(index) = key
    End Sub
    Public Overrides Property Item(ByVal key As Object) As Object
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal Value As Object)
            MyBase.Item(key) = Value

            ' A position is added only for a key that is not yet indexed. Replacing the value of
            ' an existing key keeps its position.
            If Not idxkeys.ContainsValue(key) Then

                idxkeys.Item(Count - 1) = key

            End If
        End Set
    End Property

    ''' <summary>
    ''' From the position of the removed key onward, each entry takes the key from the next
    ''' position, and the last one is dropped. Positions 0,1,2 holding A,B,C become 0,1 holding A,C
    ''' when B is removed.
    ''' </summary>
    Public Overrides Sub Remove(ByVal key As Object)
        Dim trovato As Boolean = False
        For i As Integer = 0 To Count - 1
            If idxkeys.Item(i) = key Then
                trovato = True
            End If
            If trovato Then
                If Not idxkeys.Item(i + 1) Is Nothing Then


                    idxkeys.Item(i) = idxkeys.Item(i + 1)


                    Try
                        ' Late-bound: writes the new position into the camera's Altro.tag, and any
                        ' failure is ignored.
                        Me.Cam(i).Altro.tag = i
                    Catch x As Exception

                    End Try
                Else
                    idxkeys.Remove(i)
                End If

            End If

        Next
        MyBase.Remove(key)

    End Sub
    ''' <summary>
    ''' Both collections are cleared, so positions start again from 0.
    ''' </summary>
    Public Overrides Sub Clear()
        MyBase.Clear()
        idxkeys.Clear()

    End Sub

End Class
