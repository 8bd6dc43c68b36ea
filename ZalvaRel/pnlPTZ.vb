' Drives a pan-tilt-zoom camera from a Windows Forms panel, with press-and-hold direction and zoom
' buttons, home, a scan toggle and an overlay that lists stored presets. Every camera operation
' takes one of two paths. When ServerData is set, a short query carrying camid goes through
' AccDatiHTTP. Otherwise a command string appended to link is sent, with handle h, through
' ZalvaRelIPCamera.kInvioComando. Presets parsed from the camera reply fill one shared SortedList,
' which feeds both the overlay rows (pnlPreset) and an HTML fragment. The constructor stores each
' control's designed bounds in its Tag, and the Resize handler scales them from there.
Imports System.Text.RegularExpressions
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo
Imports System.Web

Public Class pnlPTZ
    Implements iPTZ
    ''' <summary>
    ''' Handle passed with every direct camera command to ZalvaRelIPCamera.kInvioComando; the server
    ''' path never reads it.
    ''' </summary>
    Public h As IntPtr = IntPtr.Zero
    Public CameraID As Integer
    ''' <summary>
    ''' Base command prefix; each direct command is appended to it, e.g. link &amp;
    ''' "&amp;MOVE=HOME". PresetGo also derives the save-and-reboot target from it.
    ''' </summary>
    Public link As String = String.Empty
    ''' <summary>
    ''' Read only by PresetGo, to call SospendiEmail before a save-and-reboot; it may stay Nothing,
    ''' and that step is then skipped.
    ''' </summary>
    Public ipcam As ZalvaRelIPCamera = Nothing

    ''' <summary>
    ''' Reference width of the designed layout; the Resize handler scales every tagged control by
    ''' Width / dims.
    ''' </summary>
    Private dims As Integer = 360

    ''' <summary>
    ''' Shows the new-preset and save controls only when IsAuthTech is true; any error is ignored.
    ''' Call it again if that flag can change after construction.
    ''' </summary>
    Public Sub setPnlPTZ()
        Try
            btnNew.Visible = IsAuthTech
            lblNew.Visible = IsAuthTech
            pnlSalva.Visible = IsAuthTech
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pnlPTZ_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Below 10 px nothing is rescaled. Leaving here skips both SuspendLayout and the
            ' ResumeLayout after the Try, so the two stay paired.
            If Me.Width < 10 Then
                Exit Sub
            End If

            ' Example: at Width 720, pix = 2, so a control designed at (10,20) with size 30x40
            ' becomes (20,40) with size 60x80. Math.Ceiling rounds fractional results up.
            Dim pix As Double = Me.Width / dims

            Me.SuspendLayout()
            For Each ct As Control In Me.Controls
                ' Only controls tagged in the constructor are scaled. Tag is read late-bound as
                ' the Rectangle stored there, so controls added later without a Tag keep their own
                ' size.
                If Not ct.Tag Is Nothing Then
                    ct.Location = New Point(Math.Ceiling(ct.Tag.Location.X * pix), Math.Ceiling(ct.Tag.Location.Y * pix))
                    ct.Size = New Size(Math.Ceiling(ct.Tag.Width * pix), Math.Ceiling(ct.Tag.Height * pix))
                End If
            Next
        Catch ex As Exception
            ShowInLog("pnlPTZ-pnlZoom_Resize(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
        ' Sits outside the Try so layout resumes even when scaling throws.
        Me.ResumeLayout()
    End Sub

#Region "Costruttore"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' salva tutte le dimensioni dei controlli
            Dim ctl As Control
            ' Snapshot of the designed bounds, taken once before any resize. The Resize handler
            ' always scales from these values, never from the current size, so repeated resizes do
            ' not add up rounding errors.
            For Each ctl In Me.Controls
                ctl.Tag = New Rectangle(ctl.Location, ctl.Size)
            Next

            tt.SetToolTip(ptzSTOP, "STOP")
            tt.SetToolTip(ptzSCAN, "Avvia movimento continuo")
            tt.SetToolTip(ptzZOOMin, "Zoom avanti - solo modello predisposto")
            tt.SetToolTip(ptzZOOMout, "Zoom indietro - solo modello predisposto")
            tt.SetToolTip(ptzPreset, "Visualizza i preset di movimento impostati")

        Catch ex As Exception
            ShowInLog("pnlPTZ-New(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Cleared and refilled by every read of PresetList. PresetSet also scans it to choose a free
    ''' preset number for a new entry.
    ''' </summary>
    Private _presetList As New SortedList
    ''' <summary>
    ''' Initial pan, tilt and zoom speeds. The buttons use them, and PresetSet stores them with a
    ''' preset.
    ''' </summary>
    Private _speedPan As Integer = 1
    Private _speedTilt As Integer = 1
    Private _speedZoom As Integer = 2

    ''' <summary>
    ''' Scan state for the direct path only. MovePTZ flips it on every SCAN, so each SCAN alternates
    ''' between start and stop.
    ''' </summary>
    Private _isScan As Boolean = False

#Region "MOUSE DOWN"
    ''' <summary>
    ''' Direction buttons move the camera only while held. MouseDown shows the pressed image and
    ''' starts motion at the current speeds, and the matching MouseUp restores the image and sends
    ''' STOP.
    ''' </summary>
    Private Sub ptzDOWNLEFT_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzDOWNLEFT.MouseDown
        If ptzDOWNLEFT.Enabled Then
            ptzDOWNLEFT.BackgroundImage = My.Resources.ptzDOWNLEFT1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.DOWNLEFT, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzDOWN_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzDOWN.MouseDown
        If ptzDOWN.Enabled Then
            ptzDOWN.BackgroundImage = My.Resources.ptzDOWN1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.DOWN, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzDOWNRIGHT_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzDOWNRIGHT.MouseDown
        If ptzDOWNRIGHT.Enabled Then
            ptzDOWNRIGHT.BackgroundImage = My.Resources.ptzDOWNRIGHT1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.DOWNRIGHT, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzUPLEFT_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzUPLEFT.MouseDown
        If ptzUPLEFT.Enabled Then
            ptzUPLEFT.BackgroundImage = My.Resources.ptzUPLEFT1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.UPLEFT, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzUP_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzUP.MouseDown
        If ptzUP.Enabled Then
            ptzUP.BackgroundImage = My.Resources.ptzUP1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.UP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzUPRIGHT_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzUPRIGHT.MouseDown
        If ptzUPRIGHT.Enabled Then
            ptzUPRIGHT.BackgroundImage = My.Resources.ptzUPRIGHT1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.UPRIGHT, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzLEFT_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzLEFT.MouseDown
        If ptzLEFT.Enabled Then
            ptzLEFT.BackgroundImage = My.Resources.ptzLEFT1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.LEFT, _speedPan, _speedTilt)
        End If
    End Sub

    ''' <summary>
    ''' HOME changes only its image here. The movement is sent from the Click handler through
    ''' MoveHome.
    ''' </summary>
    Private Sub ptzHOME_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzHOME.MouseDown
        If ptzHOME.Enabled Then
            ptzHOME.BackgroundImage = My.Resources.ptzHOME1
        End If
    End Sub

    Private Sub ptzRIGHT_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzRIGHT.MouseDown
        If ptzRIGHT.Enabled Then
            ptzRIGHT.BackgroundImage = My.Resources.ptzRIGHT1
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.RIGHT, _speedPan, _speedTilt)
        End If
    End Sub

    ''' <summary>
    ''' Zoom runs while the button is held and stops when the matching MouseUp sends ZOOM STOP.
    ''' </summary>
    Private Sub ptzZOOMin_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzZOOMin.MouseDown
        If ptzZOOMin.Enabled Then
            ptzZOOMin.BackgroundImage = My.Resources.ptzZOOMin1
            Zoom(iPTZ.PTZ_ZOOM_OPERATION.ZOOM_TELE, _speedZoom)
        End If
    End Sub

    Private Sub ptzZOOMout_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzZOOMout.MouseDown
        If ptzZOOMout.Enabled Then
            ptzZOOMout.BackgroundImage = My.Resources.ptzZOOMout1
            Zoom(iPTZ.PTZ_ZOOM_OPERATION.ZOOM_WIDE, _speedZoom)
        End If
    End Sub

    ''' <summary>
    ''' STOP, SCAN and Preset only show the pressed image on press. Their action happens on release
    ''' or Click.
    ''' </summary>
    Private Sub ptzSTOP_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzSTOP.MouseDown
        If ptzSTOP.Enabled Then
            ptzSTOP.BackgroundImage = My.Resources.ptzSTOP1
        End If
    End Sub

    Private Sub ptzSCAN_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzSCAN.MouseDown
        If ptzSCAN.Enabled Then
            ptzSCAN.BackgroundImage = My.Resources.ptzSCAN1
        End If
    End Sub

    Private Sub ptzPreset_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzPreset.MouseDown
        If ptzPreset.Enabled Then
            ptzPreset.BackgroundImage = My.Resources.ptzPRESET1
        End If
    End Sub
#End Region

#Region "MOUSE UP"
    ''' <summary>
    ''' Every direction release sends the same STOP, whatever was pressed; on the direct path STOP
    ''' still carries the current pan and tilt speeds.
    ''' </summary>
    Private Sub ptzDOWNLEFT_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzDOWNLEFT.MouseUp
        If ptzDOWNLEFT.Enabled Then
            ptzDOWNLEFT.BackgroundImage = My.Resources.ptzDOWNLEFT
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzDOWN_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzDOWN.MouseUp
        If ptzDOWN.Enabled Then
            ptzDOWN.BackgroundImage = My.Resources.ptzDOWN
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzDOWNRIGHT_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzDOWNRIGHT.MouseUp
        If ptzDOWNRIGHT.Enabled Then
            ptzDOWNRIGHT.BackgroundImage = My.Resources.ptzDOWNRIGHT
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzUPLEFT_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzUPLEFT.MouseUp
        If ptzUPLEFT.Enabled Then
            ptzUPLEFT.BackgroundImage = My.Resources.ptzUPLEFT
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzUP_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzUP.MouseUp
        If ptzUP.Enabled Then
            ptzUP.BackgroundImage = My.Resources.ptzUP
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzUPRIGHT_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzUPRIGHT.MouseUp
        If ptzUPRIGHT.Enabled Then
            ptzUPRIGHT.BackgroundImage = My.Resources.ptzUPRIGHT
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzLEFT_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzLEFT.MouseUp
        If ptzLEFT.Enabled Then
            ptzLEFT.BackgroundImage = My.Resources.ptzLEFT
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzHOME_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzHOME.MouseUp
        If ptzHOME.Enabled Then
            ptzHOME.BackgroundImage = My.Resources.ptzHOME
        End If
    End Sub

    Private Sub ptzRIGHT_MouseUP(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzRIGHT.MouseUp
        If ptzRIGHT.Enabled Then
            ptzRIGHT.BackgroundImage = My.Resources.ptzRIGHT
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzZOOMin_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzZOOMin.MouseUp
        If ptzZOOMin.Enabled Then
            ptzZOOMin.BackgroundImage = My.Resources.ptzZOOMin
            Zoom(iPTZ.PTZ_ZOOM_OPERATION.STOP, _speedZoom)
        End If
    End Sub

    Private Sub ptzZOOMout_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzZOOMout.MouseUp
        If ptzZOOMout.Enabled Then
            ptzZOOMout.BackgroundImage = My.Resources.ptzZOOMout
            Zoom(iPTZ.PTZ_ZOOM_OPERATION.STOP, _speedZoom)
        End If
    End Sub

    ''' <summary>
    ''' The STOP button halts both pan/tilt motion and zoom.
    ''' </summary>
    Private Sub ptzSTOP_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzSTOP.MouseUp
        If ptzSTOP.Enabled Then
            ptzSTOP.BackgroundImage = My.Resources.ptzSTOP
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.STOP, _speedPan, _speedTilt)
            Zoom(iPTZ.PTZ_ZOOM_OPERATION.STOP, _speedZoom)
        End If
    End Sub

    ''' <summary>
    ''' Sends SCAN on release; on the direct path this alternates between starting and stopping the
    ''' tour through _isScan.
    ''' </summary>
    Private Sub ptzSCAN_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzSCAN.MouseUp
        If ptzSCAN.Enabled Then
            ptzSCAN.BackgroundImage = My.Resources.ptzSCAN
            MovePTZ(iPTZ.PTZ_MOVE_OPERATION.SCAN, _speedPan, _speedTilt)
        End If
    End Sub

    Private Sub ptzPreset_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ptzPreset.MouseUp
        If ptzPreset.Enabled Then
            ptzPreset.BackgroundImage = My.Resources.ptzPRESET
        End If
    End Sub
#End Region

    Private Sub ptzHOME_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ptzHOME.Click
        MoveHome()
    End Sub

    ''' <summary>
    ''' The save button sends the reserved key "savereboot" through PresetGo, which turns it into a
    ''' save-and-reboot command on the direct path.
    ''' </summary>
    Private Sub btnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalva.Click
        Try
            PresetGo("savereboot")
        Catch ex As Exception
            ShowInLog("pnlPTZ-btnSalva_Click(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub

    ''' <summary>
    ''' Parameterless delegate so ptzPresetClick can re-invoke itself on the UI thread.
    ''' </summary>
    Private Delegate Sub dg()
    ''' <summary>
    ''' Rebuilds the preset overlay from a fresh PresetList read and then shows it.
    ''' </summary>
    Private Sub ptzPresetClick()
        Try
            ' Marshals to the UI thread, so callers on other threads, such as PresetSet reached
            ' through iPTZ, can still refresh the rows.
            If Me.InvokeRequired Then
                Dim d As New dg(AddressOf ptzPresetClick)
                Me.Invoke(d, Nothing)
            Else
                ' Iterates over a copy, because disposing a child removes it from the collection
                ' being enumerated.
                For Each ctr As Control In New ArrayList(elPreset.Controls)
                    ctr.Dispose()
                Next
                elPreset.Controls.Clear()

                ' Each call performs a new network read, since the PresetList getter queries the
                ' camera or the server every time.
                Dim lst As SortedList = Me.PresetList
                If lst.Count > 0 Then
                    For Each kvp As DictionaryEntry In lst
                        ' Skips non-numeric keys and presets with no name; only these named
                        ' numeric entries become rows.
                        If IsNumeric(kvp.Key) AndAlso Not String.IsNullOrEmpty(kvp.Value) Then
                            Dim pr As New pnlPreset
                            pr.Key = kvp.Key
                            pr.Camera_ID = Me.CameraID
                            pr.Text = kvp.Value
                            ' Reserves scrollbar width up front; the elPreset_Resize call after
                            ' the loop corrects widths to the real scrollbar state.
                            Dim ww As Integer = SystemInformation.VerticalScrollBarWidth + 1
                            pr.Width = elPreset.Width - ww 'WW PER LO SCROLL BAR
                            pr.Padding = New Padding(0)
                            pr.Margin = New Padding(0)
                            pr.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                            ' Row events lead back to PresetClick (go to preset) and PresetEvent
                            ' (save preset).
                            AddHandler pr.PresetClick, AddressOf PresetClick
                            AddHandler pr.PresetEvent, AddressOf PresetEvent
                            elPreset.Controls.Add(pr)
                        End If
                    Next
                    elPreset_Resize(Nothing, EventArgs.Empty)
                End If
                ' The overlay is shown even when the list is empty, so a user can still add a new
                ' preset.
                pnlPreset.Dock = DockStyle.Fill
                pnlPreset.Visible = True
            End If
        Catch ex As Exception
            ShowInLog("pnlPTZ-ptzPreset_Click(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub
    Private Sub ptzPreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ptzPreset.Click
        ptzPresetClick()
    End Sub

    ''' <summary>
    ''' Fits every row to the list width, leaving room for the vertical scrollbar when it is
    ''' visible. Any error is ignored.
    ''' </summary>
    Private Sub elPreset_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles elPreset.Resize
        Try
            ' Collapsing the list below 5 px closes the overlay; the loop then finds no rows left.
            If elPreset.Height < 5 Then
                ChiudiEl()
            End If
            For Each ctr As Control In elPreset.Controls
                Dim ww As Integer = 1
                ' Default margin is 1 px. It widens to the scrollbar width plus 1 when the
                ' scrollbar is shown, or when the caller passes the Integer 1 as sender.
                If elPreset.VerticalScroll.Visible Then
                    ww = SystemInformation.VerticalScrollBarWidth + 1
                End If
                ' btnNew_Click passes 1 to reserve scrollbar room before it adds a row that may
                ' make the scrollbar appear.
                If TypeOf (sender) Is Integer AndAlso sender = 1 Then
                    ww = SystemInformation.VerticalScrollBarWidth + 1
                End If
                ctr.Width = elPreset.Width - ww 'WW PER LO SCROLL BAR
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends an editable "Nuovo" row with key "NEW". PresetSet later turns this key into the
    ''' first free preset number.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click, lblNew.Click
        Try
            ' Allows only one unsaved "NEW" row, by checking the last row. If the last child is
            ' not a pnlPreset, the cast fails, the error is swallowed, and the row is added
            ' anyway.
            If elPreset.Controls.Count > 0 Then
                If DirectCast(elPreset.Controls(elPreset.Controls.Count - 1), pnlPreset).Key = "NEW" Then Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            Dim pr As New pnlPreset
            pr.Text = "Nuovo"
            pr.Camera_ID = Me.CameraID
            pr.Key = "NEW"
            Dim ww As Integer = SystemInformation.VerticalScrollBarWidth + 1
            pr.Width = elPreset.Width - ww 'WW PER LO SCROLL BAR
            pr.Padding = New Padding(0)
            pr.Margin = New Padding(0)
            pr.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler pr.PresetClick, AddressOf PresetClick
            AddHandler pr.PresetEvent, AddressOf PresetEvent
            ' Narrows the existing rows first, so adding one more row that brings up the scrollbar
            ' does not clip them.
            elPreset_Resize(1, EventArgs.Empty)
            elPreset.SuspendLayout()
            elPreset.Controls.Add(pr)
            elPreset.ResumeLayout()
            elPreset.ScrollControlIntoView(pr)
            ' Processes pending layout and scroll messages, so VerticalScroll.Visible is current
            ' when widths are recomputed next.
            Application.DoEvents()

            elPreset_Resize(Nothing, EventArgs.Empty)

        Catch ex As Exception
            ShowInLog("pnlPTZ-btnNew_Click(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub

    ''' <summary>
    ''' Handler for a row's PresetClick event; moves the camera to that preset key.
    ''' </summary>
    Public Sub PresetClick(ByVal key As String)
        Try
            PresetGo(key)
        Catch ex As Exception
            ShowInLog("pnlPTZ-PresetClick(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub

    ''' <summary>
    ''' Handler for a row's PresetEvent event; saves the name under the key. PresetSet then rebuilds
    ''' the overlay.
    ''' </summary>
    Public Sub PresetEvent(ByVal key As String, ByVal testo As String)
        Try
            PresetSet(key, testo)
        Catch ex As Exception
            ShowInLog("pnlPTZ-PresetEvent(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub

    Private Sub lblClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblClose.Click, lblTit.Click
        ChiudiEl()
    End Sub
    ''' <summary>
    ''' Closes the overlay. Each row's handlers are detached before it is disposed, so the disposed
    ''' rows keep no delegates pointing back at this panel.
    ''' </summary>
    Private Sub ChiudiEl()
        Try
            For Each ctr As Control In New ArrayList(elPreset.Controls)
                If TypeOf (ctr) Is pnlPreset Then
                    RemoveHandler DirectCast(ctr, pnlPreset).PresetClick, AddressOf PresetClick
                    RemoveHandler DirectCast(ctr, pnlPreset).PresetEvent, AddressOf PresetEvent
                End If
                ctr.Dispose()
            Next

            elPreset.Controls.Clear()

            pnlPreset.Visible = False
        Catch ex As Exception
            ShowInLog("pnlPTZ-ChiudiEl(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Sub

#Region "Proprietà WEB"
    ''' <summary>
    ''' These are fixed values; the Try blocks around them cannot fail.
    ''' </summary>
    ReadOnly Property MaxPresetNum() As Integer Implements iPTZ.MaxPresetNum
        Get
            Try

                ' Preset numbers run from 1 to 255; 0 is not valid.
                Return 255 'solo 1-255, niente 0
            Catch ex As Exception
                ShowInLog("pnlPTZ-MaxPresetNum(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Get
    End Property

    ReadOnly Property MaxSpeedPan() As Integer Implements iPTZ.MaxSpeedPan
        Get
            Try

                Return 4
            Catch ex As Exception
                ShowInLog("pnlPTZ-MaxSpeedPan(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Get
    End Property

    ReadOnly Property MaxSpeedTilt() As Integer Implements iPTZ.MaxSpeedTilt
        Get
            Try

                Return 4
            Catch ex As Exception
                ShowInLog("pnlPTZ-MaxSpeedTilt(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads the camera's presets into _presetList on every access, keyed by preset number and
    ''' valued by name.
    ''' </summary>
    ReadOnly Property PresetList() As System.Collections.SortedList Implements iPTZ.PresetList
        Get
            Try
                If _presetList Is Nothing Then
                    _presetList = New System.Collections.SortedList
                End If

                Dim oRet As String
                If Not ServerData Is Nothing Then
                    ' Server path: asks the relay for the preset list of this camera.
                    oRet = AccDatiHTTP.InvioRichiestaValori(String.Format("cnd=4&info=presetlist&camid={0}", CameraID), "")
                Else
                    ' Direct path: the camera reply gets a line feed appended before parsing.
                    oRet = ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}{1}", link, "&PTZ_PRESET_GET")) & vbLf
                End If

                ' The same instance is cleared and refilled, so a reference returned earlier
                ' changes on the next read.
                _presetList.Clear()

                If Not String.IsNullOrEmpty(oRet) Then
                    ' Group 1 takes the numeric fields after "='" and group 2 the text up to the
                    ' closing quote. Example: PTZ_PRESET_GET='3,0,Porta' backtracks to group 1
                    ' "3,0" and group 2 "Porta", giving key 3 → "Porta".
                    Dim presetRiga As New System.Text.RegularExpressions.Regex("[PTZ_PRESET_GET[\s]*=[\s]*'([0-9,\-\.\+]*),([^\x0A\x0D]*)'[^.]?]*", RegexOptions.IgnoreCase)

                    Dim mts As System.Text.RegularExpressions.MatchCollection = presetRiga.Matches(oRet)
                    If mts.Count > 0 Then
                        For Each mtc As System.Text.RegularExpressions.Match In mts
                            ' A match whose first field is not a number fails CInt and is skipped.
                            ' A repeated number overwrites the earlier name, so the last one wins.
                            Try
                                If mtc.Groups.Count > 2 Then
                                    _presetList(CInt(mtc.Groups(1).Value.Split(",")(0))) = mtc.Groups(2).Value
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End If
            Catch ex As Exception
                ShowInLog("pnlPTZ-PresetList(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
            ' Returned even after an error, in which case it may be partly filled or empty.
            Return _presetList
        End Get
    End Property

    ''' <summary>
    ''' Builds HTML buttons for a web client: a fixed scan toggle first, then one button per named
    ''' numeric preset.
    ''' </summary>
    ReadOnly Property PresetListWeb() As String Implements iPTZ.PresetListWeb
        Get
            Dim rit As String = String.Empty
            Try
                Dim lst As SortedList = Me.PresetList
                ' The scan entry always comes first and sends moveptz=100 for this camera.
                rit &= String.Format("<div class=""keyBlack kPreset"" onclick=""ptzPrGo('&moveptz=100&camid={0}')"">""SCAN (start/stop)""</div>", CameraID)
                If lst.Count > 0 Then
                    For Each kvp As DictionaryEntry In lst
                        If IsNumeric(kvp.Key) AndAlso Not String.IsNullOrEmpty(kvp.Value) Then
                            ' Preset names are HTML-encoded; the key and the camera id are written
                            ' as they are.
                            rit &= String.Format("<div class=""keyBlack kPreset"" onclick=""ptzPrGo('&presetgo={0}&camid={1}')"">{2}</div>", kvp.Key, CameraID, HttpUtility.HtmlEncode(CStr(kvp.Value)))
                        End If
                    Next
                    ' Also re-fits the Windows Forms rows as a side effect of building the HTML.
                    elPreset_Resize(Nothing, EventArgs.Empty)
                End If
            Catch ex As Exception
                ShowInLog("pnlPTZ-PresetListWeb(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
            Return rit
        End Get
    End Property

    ''' <summary>
    ''' The speed setters store the value as given; the MaxSpeed limits are not applied here.
    ''' </summary>
    Property SpeedPan() As Integer Implements iPTZ.SpeedPan
        Get
            Try
                Return _speedPan
            Catch ex As Exception
                ShowInLog("pnlPTZ-SpeedPan()Get: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                If _speedPan <> value Then
                    _speedPan = value
                End If
            Catch ex As Exception
                ShowInLog("pnlPTZ-SpeedPan()Set: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Set
    End Property

    Property SpeedTilt() As Integer Implements iPTZ.SpeedTilt
        Get
            Try
                Return _speedTilt
            Catch ex As Exception
                ShowInLog("pnlPTZ-SpeedTilt()Get: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                If _speedTilt <> value Then
                    _speedTilt = value
                End If
            Catch ex As Exception
                ShowInLog("pnlPTZ-SpeedTilt()Set: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Set
    End Property

    Property SpeedZoom() As Integer Implements iPTZ.SpeedZoom
        Get
            Try
                Return _speedZoom
            Catch ex As Exception
                ShowInLog("pnlPTZ-SpeedZoom()Get: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                If _speedZoom <> value Then
                    _speedZoom = value
                End If
            Catch ex As Exception
                ShowInLog("pnlPTZ-SpeedZoom()Set: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
            End Try
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Starts or stops pan/tilt motion and returns True once a request is issued. It returns False
    ''' only when sending throws.
    ''' </summary>
    Public Function MovePTZ(ByVal cmd As iPTZ.PTZ_MOVE_OPERATION, ByVal speedPan As Integer, ByVal speedTilt As Integer) As Boolean Implements iPTZ.MovePTZ
        Try
            If Not ServerData Is Nothing Then
                ' Server path: sends the numeric value of cmd; the speeds are not sent, and
                ' _isScan is left unchanged.
                AccDatiHTTP.InvioComando(String.Format("moveptz={0}&camid={1}", CType(cmd, Integer).ToString(), CameraID), "")
            Else
                Dim cmdString As String = String.Empty

                ' Vertical moves carry only the tilt speed, horizontal moves only the pan speed,
                ' and diagonals and STOP carry both. Example: DOWNLEFT at speeds 1,1 gives
                ' "&MOVE=DOWNLEFT,1,1".
                Select Case cmd
                    Case iPTZ.PTZ_MOVE_OPERATION.DOWN
                        cmdString = String.Format("&MOVE=DOWN,{0}", speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.DOWNLEFT
                        cmdString = String.Format("&MOVE=DOWNLEFT,{0},{1}", speedPan, speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.DOWNRIGHT
                        cmdString = String.Format("&MOVE=DOWNRIGHT,{0},{1}", speedPan, speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.LEFT
                        cmdString = String.Format("&MOVE=LEFT,{0}", speedPan)
                    Case iPTZ.PTZ_MOVE_OPERATION.RIGHT
                        cmdString = String.Format("&MOVE=RIGHT,{0}", speedPan)
                    Case iPTZ.PTZ_MOVE_OPERATION.STOP
                        cmdString = String.Format("&MOVE=STOP,{0},{1}", speedPan, speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.UP
                        cmdString = String.Format("&MOVE=UP,{0}", speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.UPLEFT
                        cmdString = String.Format("&MOVE=UPLEFT,{0},{1}", speedPan, speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.UPRIGHT
                        cmdString = String.Format("&MOVE=UPRIGHT,{0},{1}", speedPan, speedTilt)
                    Case iPTZ.PTZ_MOVE_OPERATION.SCAN
                        ' The first SCAN sets up and starts the tour, and the next one disables
                        ' it.
                        If _isScan Then
                            cmdString = "&PTZ_TOUR_STATE=DISABLE"
                        Else
                            cmdString = "&PTZ_TOUR_SCAN=1,0,0,0&PTZ_TOUR_STATE=SCAN"
                        End If
                        _isScan = Not _isScan
                End Select

                ' An operation with no case above sends nothing, but the method still returns
                ' True.
                If Not String.IsNullOrEmpty(cmdString) Then
                    ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}{1}", link, cmdString))
                End If
            End If

            Return True
        Catch ex As Exception
            ShowInLog("pnlPTZ-MovePTZ(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends the home command. With no Return after the Catch, a failure returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Function MoveHome() As Boolean Implements iPTZ.MoveHome
        Try
            If Not ServerData Is Nothing Then
                AccDatiHTTP.InvioComando(String.Format("moveh=1&camid={0}", CameraID), "")
            Else
                ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}{1}", link, "&MOVE=HOME"))
            End If
            Return True
        Catch ex As Exception
            ShowInLog("pnlPTZ-MoveHome(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
    End Function

    ''' <summary>
    ''' Moves to a stored preset, or saves and reboots when key is "savereboot". Returns True, or
    ''' False if sending throws.
    ''' </summary>
    Public Function PresetGo(ByVal key As String) As Object Implements iPTZ.PresetGo
        Try
            If Not ServerData Is Nothing Then
                ' The server path forwards the key unchanged, "savereboot" included.
                AccDatiHTTP.InvioComando(String.Format("presetgo={0}&camid={1}", key, CameraID), "")
            Else
                If key = "savereboot" Then
                    Try
                        If Not ipcam Is Nothing Then
                            ' Email is suspended before the reboot. A failure here is ignored, so
                            ' the reboot command is still sent.
                            ipcam.SospendiEmail()
                        End If
                    Catch ex As Exception
                    End Try
                    ' The "/encoder" segment of link is replaced with "/system" for this command
                    ' only.
                    ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}&SAVE_REBOOT", link.Replace("/encoder", "/system")))
                Else
                    ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}&PTZ_PRESET_GO={1}", link, key))
                End If
            End If

            Return True
        Catch ex As Exception
            ShowInLog("pnlPTZ-PresetGo(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Saves a preset name, assigning a number when the key is "NEW", then rebuilds the overlay.
    ''' </summary>
    Public Function PresetSet(ByVal key As String, ByVal nome As String) As Object Implements iPTZ.PresetSet
        Try
            If Not ServerData Is Nothing Then
                ' The name is URL-escaped, and Nothing is sent as an empty string.
                AccDatiHTTP.InvioComando(String.Format("presetset={0}&camid={1}&pnome={2}", key, CameraID, Uri.EscapeDataString(If(nome, String.Empty))), "")
            Else
                Dim isempty As String
                ' The second field of the command is "1" when a name is given and "0" when it is
                ' empty.
                If String.IsNullOrEmpty(nome) Then
                    isempty = "0"
                Else
                    isempty = "1"
                End If
                ' A "NEW" row saved with an empty name sends nothing.
                If Not (isempty = "0" AndAlso key = "NEW") Then
                    If key = "NEW" Then
                        ' Takes the first gap in the sorted numbers. Example: with keys 1,2,4 the
                        ' count goes 1→2→3, and key 4 > 3 stops it, giving 3. With keys 1,2 it
                        ' gives 3.
                        Dim nKey As Integer = 1
                        For Each kvp As DictionaryEntry In _presetList
                            If IsNumeric(kvp.Key) Then
                                Dim n1 As Integer = kvp.Key
                                If n1 > nKey Then
                                    Exit For
                                End If
                                nKey += 1
                            End If
                        Next
                        key = nKey.ToString
                    End If

                    ' Stores the current SpeedPan, SpeedTilt and SpeedZoom with the preset.
                    ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}&PTZ_PRESET_SET={1},{2},0,0,65535,{3},{4},{5},10,{6}", link, key, isempty, SpeedPan, SpeedTilt, SpeedZoom, Uri.EscapeDataString(If(nome, String.Empty))))
                End If
            End If
            ' Refreshes the overlay on every path, even when no command was sent.
            ptzPresetClick()
            Return True
        Catch ex As Exception
            ShowInLog("pnlPTZ-PresetSet(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Zooms in or out, or stops, at the given speed. Returns True once issued, or False if sending
    ''' throws.
    ''' </summary>
    Public Function Zoom(ByVal cmd As iPTZ.PTZ_ZOOM_OPERATION, ByVal speed As Integer) As Boolean Implements iPTZ.Zoom
        Try
            If Not ServerData Is Nothing Then
                AccDatiHTTP.InvioComando(String.Format("zoomptz={0}&camid={1}", CType(cmd, Integer).ToString(), CameraID), "")
            Else
                Dim cmdString As String = String.Empty

                Select Case cmd
                    Case iPTZ.PTZ_ZOOM_OPERATION.ZOOM_TELE
                        cmdString = String.Format("&ZOOM=TELE,{0}", speed)
                    Case iPTZ.PTZ_ZOOM_OPERATION.ZOOM_WIDE
                        cmdString = String.Format("&ZOOM=WIDE,{0}", speed)
                    Case iPTZ.PTZ_ZOOM_OPERATION.STOP
                        ' STOP still carries the speed value in the direct command.
                        cmdString = String.Format("&ZOOM=STOP,{0}", speed)
                End Select

                If Not String.IsNullOrEmpty(cmdString) Then
                    ZalvaRelIPCamera.kInvioComando(h, String.Format("{0}{1}", link, cmdString))
                End If
            End If

            Return True
        Catch ex As Exception
            ShowInLog("pnlPTZ-Zoom(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "ZalvaRel")
        End Try
        Return False
    End Function
End Class
