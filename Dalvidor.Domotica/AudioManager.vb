Imports System.IO
Imports Dalvidor.SorgenteVideo

Public Class AudioManager
    ''' <summary>
    ''' Pairs a file's full path with the integer key it is stored under in _lista, so ID always
    ''' equals the Hashtable key.
    ''' </summary>
    Public Class Canzone
        Public Sub New(ByVal FileName As String, ByVal ID As Integer)
            Me.FileName = FileName
            Me.ID = ID
        End Sub

        Public FileName As String = String.Empty
        Public ID As Integer = 0
    End Class
    ''' <summary>
    ''' Declared WithEvents so that ap_OnFilePlayComplete receives the player's end-of-clip event
    ''' and advances the playlist.
    ''' </summary>
    Private WithEvents ap As New AudioPlayer

    ''' <summary>
    ''' Playlist keyed by Integer IDs 0..n-1. GetList fills it the first time any member finds it
    ''' empty, and does not re-read the folder while it holds entries.
    ''' </summary>
    Private _lista As New Hashtable()

    Public ReadOnly Property GetList() As Hashtable
        Get
            ' Errors are logged and leave the list empty, so a later call tries the folder again.
            ' A missing folder, for example, makes GetFiles throw.
            Try

                If Not String.IsNullOrEmpty(DB.Globali.AudioFolder) Then
                    If _lista.Count = 0 Then
                        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(DB.Globali.AudioFolder)
                        ' The "*.*" pattern takes every file in the folder, not only audio files.
                        ' Each file gets the next ID in the order GetFiles returns them, so three
                        ' files become IDs 0, 1 and 2.
                        Dim fi() As System.IO.FileInfo = di.GetFiles("*.*")

                        Dim index As Integer = 0
                        Dim lastId As Integer = 0

                        For Each s As System.IO.FileInfo In fi
                            Dim c As New Canzone(s.FullName, lastId)
                            _lista.Item(c.ID) = c
                            lastId += 1
                        Next
                    End If
                End If
            Catch ex As Exception
                DB.Globali.ShowInLog("AudioManager-GetList()", ex, "Sistema", "Domotica")
            End Try
            ' Returns the Hashtable instance the class keeps, so a caller that changes it changes
            ' the playlist.
            Return _lista
        End Get
    End Property

    Public ReadOnly Property GetListHTML() As String
        Get
            Dim ret As String = String.Empty
            Try
                If _lista.Count = 0 Then
                    _lista = GetList()
                End If
                ' Hashtable enumeration order is unspecified, so the entries need not appear in ID
                ' order.
                Dim nEnum As IDictionaryEnumerator = _lista.GetEnumerator()
                Dim voce As DictionaryEntry

                While nEnum.MoveNext()
                    voce = nEnum.Current
                    ' Only Integer keys holding a Canzone are rendered. The key is offset by 1000
                    ' in the onclick call, so the song with ID 3 produces PlayID(1003). Its label
                    ' is the file name without folder or extension.
                    If IsNumeric(voce.Key) AndAlso TypeOf (voce.Value) Is Canzone Then
                        ret &= String.Format("<div onclick='PlayID({0});'>{1}</div>", CType(voce.Key, Integer) + 1000, Path.GetFileNameWithoutExtension(CType(voce.Value, Canzone).FileName))
                    End If
                End While
            Catch ex As Exception

            End Try
            ' On an exception, whatever markup was built up to that point is returned, possibly an
            ' empty string.
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Index into _lista that Play(), CurrentTitle, PlayAvanti and PlayIndietro act on. Play(id)
    ''' sets it even when no song has that ID.
    ''' </summary>
    Private _CurrentId As Integer = 0
    ''' <summary>
    ''' Values pass straight through from AudioPlayer in its units. A missing player or any
    ''' exception yields 0.
    ''' </summary>
    Public Property CurrentPosition() As Long
        Get
            Try
                If Not ap Is Nothing Then
                    Return ap.CurrentPosition
                Else
                    Return 0
                End If
            Catch ex As Exception

            End Try
            Return 0
        End Get
        Set(ByVal value As Long)
            Try
                If Not ap Is Nothing Then
                    ap.CurrentPosition = value
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Readonly Property EndPosition() As Long
        Get
            If Not ap Is Nothing Then
                Return ap.EndPosition
            Else
                Return 0
            End If
        End Get
    End Property

    Public Overridable Property CurrentTime() As TimeSpan
        Get
            Try
                If Not ap Is Nothing Then
                    Return ap.CurrentTime
                Else
                    Return (New TimeSpan())
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As TimeSpan)
            Try
                If Not ap Is Nothing Then
                    ap.CurrentTime = value
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public ReadOnly Property EndTime() As TimeSpan
        Get
            Try
                If Not ap Is Nothing Then
                    Return ap.EndTime
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Adds rateAdjust to the player's current playback rate.
    ''' </summary>
    Public Sub ModifyRate(ByVal rateAdjust As Double)
        Try
            If Not ap Is Nothing Then
                ap.ModifyRate(rateAdjust)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property CurrentTitle() As String
        Get
            Try
                If _lista.Count = 0 Then
                    _lista = GetList()
                End If
                ' Hashtable.Item returns Nothing for a missing key, so an unknown _CurrentId gives
                ' an empty title.
                If (TypeOf (_lista.Item(_CurrentId)) Is Canzone AndAlso Not String.IsNullOrEmpty(CType(_lista.Item(_CurrentId), Canzone).FileName)) Then
                    Return Path.GetFileNameWithoutExtension(CType(_lista.Item(_CurrentId), Canzone).FileName)
                End If
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public Sub Play()
        Play(_CurrentId)
    End Sub

    Public Sub Play(ByVal id As Integer)
        Try
            _CurrentId = id
            If _lista.Count = 0 Then
                _lista = GetList()
            End If
            ' If id has no song, for example 7 in a five-song list, Play(String.Empty) is sent
            ' instead. That makes the player pause or resume whatever clip it already has loaded.
            If (TypeOf (_lista.Item(id)) Is Canzone AndAlso Not String.IsNullOrEmpty(CType(_lista.Item(id), Canzone).FileName)) Then
                ap.Play(CType(_lista.Item(id), Canzone).FileName)
            Else
                ap.Play(String.Empty)
            End If
        Catch ex As Exception
            DB.Globali.ShowInLog("AudioManager-Play()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    Public Sub PlayAvanti()
        Try
            If _lista.Count = 0 Then
                _lista = GetList()
            End If
            ' Wraps forward: with five songs, ID 4 moves to 0. With an empty list the ID stays at
            ' 0 and nothing is played.
            If _CurrentId + 1 >= _lista.Count Then
                _CurrentId = 0
            Else
                _CurrentId += 1
            End If
            If (TypeOf (_lista.Item(_CurrentId)) Is Canzone AndAlso Not String.IsNullOrEmpty(CType(_lista.Item(_CurrentId), Canzone).FileName)) Then
                ap.Play(CType(_lista.Item(_CurrentId), Canzone).FileName)
            Else
                Exit Sub
            End If
        Catch ex As Exception
            DB.Globali.ShowInLog("AudioManager-PlayAvanti()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    Public Sub PlayIndietro()
        Try
            If _lista.Count = 0 Then
                _lista = GetList()
            End If
            ' Wraps backward: with five songs, ID 0 moves to 4. An empty list gives -1 and nothing
            ' is played.
            If _CurrentId <= 0 Then
                _CurrentId = _lista.Count - 1
            Else
                _CurrentId -= 1
            End If
            If (TypeOf (_lista.Item(_CurrentId)) Is Canzone AndAlso Not String.IsNullOrEmpty(CType(_lista.Item(_CurrentId), Canzone).FileName)) Then
                ap.Play(CType(_lista.Item(_CurrentId), Canzone).FileName)
            End If
        Catch ex As Exception
            DB.Globali.ShowInLog("AudioManager-PlayIndietro()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    Public Sub Mute()
        Try
            If Not ap Is Nothing Then
                ap.Mute()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Property Volume() As Integer
        Get
            Try
                If Not ap Is Nothing Then
                    Return ap.Volume
                End If
            Catch ex As Exception

            End Try
            ' Nothing converts to 0 for an Integer, so a missing player or an error reads as
            ' volume 0.
            Return Nothing
        End Get
        Set(ByVal value As Integer)
            Try
                If Not ap Is Nothing Then
                    ap.Volume = value
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Returns True whenever the player's Stop call does not throw, even if the player reports it
    ''' was not playing. After a logged exception the function ends with no Return and so yields
    ''' False.
    ''' </summary>
    Public Function [Stop]() As Boolean
        Try
            ap.Stop()
            Return True
        Catch ex As Exception
            DB.Globali.ShowInLog("AudioManager-[Stop]()", ex, "Sistema", "Domotica")
        End Try
    End Function

    ''' <summary>
    ''' The player raises this from its timer callback, so advancing to the next song runs on that
    ''' timer's thread.
    ''' </summary>
    Private Sub ap_OnFilePlayComplete(ByVal sender As Object) Handles ap.OnFilePlayComplete
        PlayAvanti()
    End Sub
End Class
