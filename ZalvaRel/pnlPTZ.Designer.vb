<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlPTZ
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla all'interno dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlPreset = New System.Windows.Forms.Panel
        Me.pnlPresetCont = New System.Windows.Forms.Panel
        Me.elPreset = New System.Windows.Forms.FlowLayoutPanel
        Me.pnlSalva = New System.Windows.Forms.Panel
        Me.btnSalva = New System.Windows.Forms.Button
        Me.pnlTit = New System.Windows.Forms.Panel
        Me.btnNew = New System.Windows.Forms.Button
        Me.lblNew = New System.Windows.Forms.Label
        Me.lblClose = New System.Windows.Forms.Label
        Me.lblTit = New System.Windows.Forms.Label
        Me.ptzPreset = New System.Windows.Forms.Button
        Me.ptzSCAN = New System.Windows.Forms.Button
        Me.ptzSTOP = New System.Windows.Forms.Button
        Me.ptzZOOMout = New System.Windows.Forms.Button
        Me.ptzZOOMin = New System.Windows.Forms.Button
        Me.ptzHOME = New System.Windows.Forms.Button
        Me.ptzUP = New System.Windows.Forms.Button
        Me.ptzDOWN = New System.Windows.Forms.Button
        Me.ptzRIGHT = New System.Windows.Forms.Button
        Me.ptzLEFT = New System.Windows.Forms.Button
        Me.ptzDOWNRIGHT = New System.Windows.Forms.Button
        Me.ptzDOWNLEFT = New System.Windows.Forms.Button
        Me.ptzUPRIGHT = New System.Windows.Forms.Button
        Me.ptzUPLEFT = New System.Windows.Forms.Button
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlPreset.SuspendLayout()
        Me.pnlPresetCont.SuspendLayout()
        Me.pnlSalva.SuspendLayout()
        Me.pnlTit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPreset
        '
        Me.pnlPreset.BackColor = System.Drawing.Color.Black
        Me.pnlPreset.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlPreset.Controls.Add(Me.pnlPresetCont)
        Me.pnlPreset.Controls.Add(Me.pnlSalva)
        Me.pnlPreset.Controls.Add(Me.pnlTit)
        Me.pnlPreset.Location = New System.Drawing.Point(78, 73)
        Me.pnlPreset.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlPreset.Name = "pnlPreset"
        Me.pnlPreset.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlPreset.Size = New System.Drawing.Size(271, 174)
        Me.pnlPreset.TabIndex = 28
        Me.pnlPreset.Visible = False
        '
        'pnlPresetCont
        '
        Me.pnlPresetCont.AutoScroll = True
        Me.pnlPresetCont.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlPresetCont.Controls.Add(Me.elPreset)
        Me.pnlPresetCont.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPresetCont.Location = New System.Drawing.Point(1, 25)
        Me.pnlPresetCont.Name = "pnlPresetCont"
        Me.pnlPresetCont.Size = New System.Drawing.Size(269, 121)
        Me.pnlPresetCont.TabIndex = 38
        '
        'elPreset
        '
        Me.elPreset.AutoScroll = True
        Me.elPreset.BackColor = System.Drawing.Color.Transparent
        Me.elPreset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.elPreset.Location = New System.Drawing.Point(0, 0)
        Me.elPreset.Margin = New System.Windows.Forms.Padding(0)
        Me.elPreset.Name = "elPreset"
        Me.elPreset.Size = New System.Drawing.Size(269, 121)
        Me.elPreset.TabIndex = 0
        '
        'pnlSalva
        '
        Me.pnlSalva.Controls.Add(Me.btnSalva)
        Me.pnlSalva.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSalva.Location = New System.Drawing.Point(1, 146)
        Me.pnlSalva.Name = "pnlSalva"
        Me.pnlSalva.Size = New System.Drawing.Size(269, 27)
        Me.pnlSalva.TabIndex = 39
        '
        'btnSalva
        '
        Me.btnSalva.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalva.BackColor = System.Drawing.Color.Transparent
        Me.btnSalva.BackgroundImage = My.Resources.Resources.TastoGenerico
        Me.btnSalva.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSalva.FlatAppearance.BorderSize = 0
        Me.btnSalva.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSalva.ForeColor = System.Drawing.Color.White
        Me.btnSalva.Location = New System.Drawing.Point(155, 2)
        Me.btnSalva.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSalva.Name = "btnSalva"
        Me.btnSalva.Size = New System.Drawing.Size(109, 25)
        Me.btnSalva.TabIndex = 15
        Me.btnSalva.Text = "Salva e riparti"
        Me.btnSalva.UseVisualStyleBackColor = False
        '
        'pnlTit
        '
        Me.pnlTit.BackgroundImage = My.Resources.Resources.barraNew42
        Me.pnlTit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlTit.Controls.Add(Me.btnNew)
        Me.pnlTit.Controls.Add(Me.lblNew)
        Me.pnlTit.Controls.Add(Me.lblClose)
        Me.pnlTit.Controls.Add(Me.lblTit)
        Me.pnlTit.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTit.Location = New System.Drawing.Point(1, 1)
        Me.pnlTit.Name = "pnlTit"
        Me.pnlTit.Size = New System.Drawing.Size(269, 24)
        Me.pnlTit.TabIndex = 36
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.BackColor = System.Drawing.Color.Transparent
        Me.btnNew.BackgroundImage = My.Resources.Resources.HoverGradientButton15_Image
        Me.btnNew.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNew.FlatAppearance.BorderSize = 0
        Me.btnNew.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.btnNew.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnNew.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNew.Location = New System.Drawing.Point(180, 4)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(16, 16)
        Me.btnNew.TabIndex = 23
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'lblNew
        '
        Me.lblNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNew.AutoSize = True
        Me.lblNew.BackColor = System.Drawing.Color.Transparent
        Me.lblNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNew.ForeColor = System.Drawing.Color.White
        Me.lblNew.Location = New System.Drawing.Point(194, 5)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(39, 13)
        Me.lblNew.TabIndex = 24
        Me.lblNew.Text = "Nuovo"
        '
        'lblClose
        '
        Me.lblClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblClose.AutoSize = True
        Me.lblClose.BackColor = System.Drawing.Color.Transparent
        Me.lblClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClose.ForeColor = System.Drawing.Color.White
        Me.lblClose.Location = New System.Drawing.Point(252, 0)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(15, 17)
        Me.lblClose.TabIndex = 13
        Me.lblClose.Text = "x"
        '
        'lblTit
        '
        Me.lblTit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTit.AutoSize = True
        Me.lblTit.BackColor = System.Drawing.Color.Transparent
        Me.lblTit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTit.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTit.ForeColor = System.Drawing.Color.White
        Me.lblTit.Location = New System.Drawing.Point(4, 3)
        Me.lblTit.Name = "lblTit"
        Me.lblTit.Size = New System.Drawing.Size(60, 17)
        Me.lblTit.TabIndex = 7
        Me.lblTit.Text = "Preset:"
        '
        'ptzPreset
        '
        Me.ptzPreset.BackColor = System.Drawing.Color.Transparent
        Me.ptzPreset.BackgroundImage = My.Resources.Resources.ptzPRESET
        Me.ptzPreset.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzPreset.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzPreset.FlatAppearance.BorderSize = 0
        Me.ptzPreset.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzPreset.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzPreset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzPreset.ForeColor = System.Drawing.Color.White
        Me.ptzPreset.Location = New System.Drawing.Point(87, 435)
        Me.ptzPreset.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzPreset.Name = "ptzPreset"
        Me.ptzPreset.Size = New System.Drawing.Size(161, 81)
        Me.ptzPreset.TabIndex = 23
        Me.ptzPreset.UseVisualStyleBackColor = False
        '
        'ptzSCAN
        '
        Me.ptzSCAN.BackColor = System.Drawing.Color.Transparent
        Me.ptzSCAN.BackgroundImage = My.Resources.Resources.ptzSCAN
        Me.ptzSCAN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzSCAN.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzSCAN.FlatAppearance.BorderSize = 0
        Me.ptzSCAN.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzSCAN.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzSCAN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzSCAN.ForeColor = System.Drawing.Color.White
        Me.ptzSCAN.Location = New System.Drawing.Point(27, 317)
        Me.ptzSCAN.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzSCAN.Name = "ptzSCAN"
        Me.ptzSCAN.Size = New System.Drawing.Size(88, 88)
        Me.ptzSCAN.TabIndex = 22
        Me.ptzSCAN.UseVisualStyleBackColor = False
        '
        'ptzSTOP
        '
        Me.ptzSTOP.BackColor = System.Drawing.Color.Transparent
        Me.ptzSTOP.BackgroundImage = My.Resources.Resources.ptzSTOP
        Me.ptzSTOP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzSTOP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzSTOP.FlatAppearance.BorderSize = 0
        Me.ptzSTOP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzSTOP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzSTOP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzSTOP.ForeColor = System.Drawing.Color.White
        Me.ptzSTOP.Location = New System.Drawing.Point(136, 317)
        Me.ptzSTOP.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzSTOP.Name = "ptzSTOP"
        Me.ptzSTOP.Size = New System.Drawing.Size(88, 88)
        Me.ptzSTOP.TabIndex = 21
        Me.ptzSTOP.UseVisualStyleBackColor = False
        '
        'ptzZOOMout
        '
        Me.ptzZOOMout.BackColor = System.Drawing.Color.Transparent
        Me.ptzZOOMout.BackgroundImage = My.Resources.Resources.ptzZOOMout
        Me.ptzZOOMout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzZOOMout.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzZOOMout.FlatAppearance.BorderSize = 0
        Me.ptzZOOMout.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzZOOMout.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzZOOMout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzZOOMout.ForeColor = System.Drawing.Color.White
        Me.ptzZOOMout.Location = New System.Drawing.Point(254, 371)
        Me.ptzZOOMout.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzZOOMout.Name = "ptzZOOMout"
        Me.ptzZOOMout.Size = New System.Drawing.Size(88, 88)
        Me.ptzZOOMout.TabIndex = 20
        Me.ptzZOOMout.UseVisualStyleBackColor = False
        '
        'ptzZOOMin
        '
        Me.ptzZOOMin.BackColor = System.Drawing.Color.Transparent
        Me.ptzZOOMin.BackgroundImage = My.Resources.Resources.ptzZOOMin
        Me.ptzZOOMin.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzZOOMin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzZOOMin.FlatAppearance.BorderSize = 0
        Me.ptzZOOMin.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzZOOMin.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzZOOMin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzZOOMin.ForeColor = System.Drawing.Color.White
        Me.ptzZOOMin.Location = New System.Drawing.Point(254, 274)
        Me.ptzZOOMin.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzZOOMin.Name = "ptzZOOMin"
        Me.ptzZOOMin.Size = New System.Drawing.Size(88, 88)
        Me.ptzZOOMin.TabIndex = 19
        Me.ptzZOOMin.UseVisualStyleBackColor = False
        '
        'ptzHOME
        '
        Me.ptzHOME.BackColor = System.Drawing.Color.Transparent
        Me.ptzHOME.BackgroundImage = My.Resources.Resources.ptzHOME
        Me.ptzHOME.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzHOME.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzHOME.FlatAppearance.BorderSize = 0
        Me.ptzHOME.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzHOME.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzHOME.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzHOME.ForeColor = System.Drawing.Color.White
        Me.ptzHOME.Location = New System.Drawing.Point(136, 100)
        Me.ptzHOME.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzHOME.Name = "ptzHOME"
        Me.ptzHOME.Size = New System.Drawing.Size(81, 85)
        Me.ptzHOME.TabIndex = 13
        Me.ptzHOME.UseVisualStyleBackColor = False
        '
        'ptzUP
        '
        Me.ptzUP.BackColor = System.Drawing.Color.Transparent
        Me.ptzUP.BackgroundImage = My.Resources.Resources.ptzUP
        Me.ptzUP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzUP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzUP.FlatAppearance.BorderSize = 0
        Me.ptzUP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzUP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzUP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzUP.ForeColor = System.Drawing.Color.White
        Me.ptzUP.Location = New System.Drawing.Point(136, 14)
        Me.ptzUP.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzUP.Name = "ptzUP"
        Me.ptzUP.Size = New System.Drawing.Size(81, 86)
        Me.ptzUP.TabIndex = 10
        Me.ptzUP.UseVisualStyleBackColor = False
        '
        'ptzDOWN
        '
        Me.ptzDOWN.BackColor = System.Drawing.Color.Transparent
        Me.ptzDOWN.BackgroundImage = My.Resources.Resources.ptzDOWN
        Me.ptzDOWN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzDOWN.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzDOWN.FlatAppearance.BorderSize = 0
        Me.ptzDOWN.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzDOWN.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzDOWN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzDOWN.ForeColor = System.Drawing.Color.White
        Me.ptzDOWN.Location = New System.Drawing.Point(136, 185)
        Me.ptzDOWN.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzDOWN.Name = "ptzDOWN"
        Me.ptzDOWN.Size = New System.Drawing.Size(81, 92)
        Me.ptzDOWN.TabIndex = 16
        Me.ptzDOWN.UseVisualStyleBackColor = False
        '
        'ptzRIGHT
        '
        Me.ptzRIGHT.BackColor = System.Drawing.Color.Transparent
        Me.ptzRIGHT.BackgroundImage = My.Resources.Resources.ptzRIGHT
        Me.ptzRIGHT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzRIGHT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzRIGHT.FlatAppearance.BorderSize = 0
        Me.ptzRIGHT.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzRIGHT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzRIGHT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzRIGHT.ForeColor = System.Drawing.Color.White
        Me.ptzRIGHT.Location = New System.Drawing.Point(217, 100)
        Me.ptzRIGHT.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzRIGHT.Name = "ptzRIGHT"
        Me.ptzRIGHT.Size = New System.Drawing.Size(93, 85)
        Me.ptzRIGHT.TabIndex = 15
        Me.ptzRIGHT.UseVisualStyleBackColor = False
        '
        'ptzLEFT
        '
        Me.ptzLEFT.BackColor = System.Drawing.Color.Transparent
        Me.ptzLEFT.BackgroundImage = My.Resources.Resources.ptzLEFT
        Me.ptzLEFT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzLEFT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzLEFT.FlatAppearance.BorderSize = 0
        Me.ptzLEFT.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzLEFT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzLEFT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzLEFT.ForeColor = System.Drawing.Color.White
        Me.ptzLEFT.Location = New System.Drawing.Point(47, 100)
        Me.ptzLEFT.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzLEFT.Name = "ptzLEFT"
        Me.ptzLEFT.Size = New System.Drawing.Size(89, 85)
        Me.ptzLEFT.TabIndex = 14
        Me.ptzLEFT.UseVisualStyleBackColor = False
        '
        'ptzDOWNRIGHT
        '
        Me.ptzDOWNRIGHT.BackColor = System.Drawing.Color.Transparent
        Me.ptzDOWNRIGHT.BackgroundImage = My.Resources.Resources.ptzDOWNRIGHT
        Me.ptzDOWNRIGHT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzDOWNRIGHT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzDOWNRIGHT.FlatAppearance.BorderSize = 0
        Me.ptzDOWNRIGHT.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzDOWNRIGHT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzDOWNRIGHT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzDOWNRIGHT.ForeColor = System.Drawing.Color.White
        Me.ptzDOWNRIGHT.Location = New System.Drawing.Point(217, 185)
        Me.ptzDOWNRIGHT.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzDOWNRIGHT.Name = "ptzDOWNRIGHT"
        Me.ptzDOWNRIGHT.Size = New System.Drawing.Size(88, 88)
        Me.ptzDOWNRIGHT.TabIndex = 18
        Me.ptzDOWNRIGHT.UseVisualStyleBackColor = False
        '
        'ptzDOWNLEFT
        '
        Me.ptzDOWNLEFT.BackColor = System.Drawing.Color.Transparent
        Me.ptzDOWNLEFT.BackgroundImage = My.Resources.Resources.ptzDOWNLEFT
        Me.ptzDOWNLEFT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzDOWNLEFT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzDOWNLEFT.FlatAppearance.BorderSize = 0
        Me.ptzDOWNLEFT.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzDOWNLEFT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzDOWNLEFT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzDOWNLEFT.ForeColor = System.Drawing.Color.White
        Me.ptzDOWNLEFT.Location = New System.Drawing.Point(51, 185)
        Me.ptzDOWNLEFT.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzDOWNLEFT.Name = "ptzDOWNLEFT"
        Me.ptzDOWNLEFT.Size = New System.Drawing.Size(85, 87)
        Me.ptzDOWNLEFT.TabIndex = 17
        Me.ptzDOWNLEFT.UseVisualStyleBackColor = False
        '
        'ptzUPRIGHT
        '
        Me.ptzUPRIGHT.BackColor = System.Drawing.Color.Transparent
        Me.ptzUPRIGHT.BackgroundImage = My.Resources.Resources.ptzUPRIGHT
        Me.ptzUPRIGHT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzUPRIGHT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzUPRIGHT.FlatAppearance.BorderSize = 0
        Me.ptzUPRIGHT.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzUPRIGHT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzUPRIGHT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzUPRIGHT.ForeColor = System.Drawing.Color.White
        Me.ptzUPRIGHT.Location = New System.Drawing.Point(217, 19)
        Me.ptzUPRIGHT.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzUPRIGHT.Name = "ptzUPRIGHT"
        Me.ptzUPRIGHT.Size = New System.Drawing.Size(85, 81)
        Me.ptzUPRIGHT.TabIndex = 12
        Me.ptzUPRIGHT.UseVisualStyleBackColor = False
        '
        'ptzUPLEFT
        '
        Me.ptzUPLEFT.BackColor = System.Drawing.Color.Transparent
        Me.ptzUPLEFT.BackgroundImage = My.Resources.Resources.ptzUPLEFT
        Me.ptzUPLEFT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ptzUPLEFT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptzUPLEFT.FlatAppearance.BorderSize = 0
        Me.ptzUPLEFT.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ptzUPLEFT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ptzUPLEFT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ptzUPLEFT.ForeColor = System.Drawing.Color.White
        Me.ptzUPLEFT.Location = New System.Drawing.Point(56, 20)
        Me.ptzUPLEFT.Margin = New System.Windows.Forms.Padding(0)
        Me.ptzUPLEFT.Name = "ptzUPLEFT"
        Me.ptzUPLEFT.Size = New System.Drawing.Size(80, 82)
        Me.ptzUPLEFT.TabIndex = 11
        Me.ptzUPLEFT.UseVisualStyleBackColor = False
        '
        'pnlPTZ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlPreset)
        Me.Controls.Add(Me.ptzPreset)
        Me.Controls.Add(Me.ptzSCAN)
        Me.Controls.Add(Me.ptzSTOP)
        Me.Controls.Add(Me.ptzZOOMout)
        Me.Controls.Add(Me.ptzZOOMin)
        Me.Controls.Add(Me.ptzHOME)
        Me.Controls.Add(Me.ptzUP)
        Me.Controls.Add(Me.ptzDOWN)
        Me.Controls.Add(Me.ptzRIGHT)
        Me.Controls.Add(Me.ptzLEFT)
        Me.Controls.Add(Me.ptzDOWNRIGHT)
        Me.Controls.Add(Me.ptzDOWNLEFT)
        Me.Controls.Add(Me.ptzUPRIGHT)
        Me.Controls.Add(Me.ptzUPLEFT)
        Me.DoubleBuffered = True
        Me.Name = "pnlPTZ"
        Me.Size = New System.Drawing.Size(360, 540)
        Me.pnlPreset.ResumeLayout(False)
        Me.pnlPresetCont.ResumeLayout(False)
        Me.pnlSalva.ResumeLayout(False)
        Me.pnlTit.ResumeLayout(False)
        Me.pnlTit.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ptzUP As System.Windows.Forms.Button
    Friend WithEvents ptzUPLEFT As System.Windows.Forms.Button
    Friend WithEvents ptzUPRIGHT As System.Windows.Forms.Button
    Friend WithEvents ptzRIGHT As System.Windows.Forms.Button
    Friend WithEvents ptzLEFT As System.Windows.Forms.Button
    Friend WithEvents ptzHOME As System.Windows.Forms.Button
    Friend WithEvents ptzDOWNRIGHT As System.Windows.Forms.Button
    Friend WithEvents ptzDOWNLEFT As System.Windows.Forms.Button
    Friend WithEvents ptzDOWN As System.Windows.Forms.Button
    Friend WithEvents ptzZOOMin As System.Windows.Forms.Button
    Friend WithEvents ptzZOOMout As System.Windows.Forms.Button
    Friend WithEvents ptzSTOP As System.Windows.Forms.Button
    Friend WithEvents ptzSCAN As System.Windows.Forms.Button
    Friend WithEvents ptzPreset As System.Windows.Forms.Button
    Friend WithEvents pnlPreset As System.Windows.Forms.Panel
    Friend WithEvents pnlTit As System.Windows.Forms.Panel
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents lblTit As System.Windows.Forms.Label
    Friend WithEvents pnlPresetCont As System.Windows.Forms.Panel
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents pnlSalva As System.Windows.Forms.Panel
    Friend WithEvents btnSalva As System.Windows.Forms.Button
    Friend WithEvents elPreset As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tt As System.Windows.Forms.ToolTip

End Class
