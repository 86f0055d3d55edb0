<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
  'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
  'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
    Me.ni = New System.Windows.Forms.NotifyIcon(Me.components)
    Me.lblProgramm = New System.Windows.Forms.Label()
    Me.lblVersion = New System.Windows.Forms.Label()
    Me.butBeenden = New System.Windows.Forms.Button()
    Me.lblBorder = New System.Windows.Forms.Label()
    Me.lblStatus = New System.Windows.Forms.Label()
    Me.butEinstellungen = New System.Windows.Forms.Button()
    Me.txtTAPIServer = New System.Windows.Forms.TextBox()
    Me.cmStandard = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.lblTAPIServer = New System.Windows.Forms.Label()
    Me.lblPort = New System.Windows.Forms.Label()
    Me.txtPort = New System.Windows.Forms.TextBox()
    Me.imlEvents = New System.Windows.Forms.ImageList(Me.components)
    Me.lblEventIcon = New System.Windows.Forms.Label()
    Me.lblEvent = New System.Windows.Forms.Label()
    Me.lblInternalNumber = New System.Windows.Forms.Label()
    Me.lblEventErrorIcon = New System.Windows.Forms.Label()
    Me.lblEventError = New System.Windows.Forms.Label()
    Me.lblLastError = New System.Windows.Forms.Label()
    Me.lblLineError = New System.Windows.Forms.Label()
    Me.lblTop = New System.Windows.Forms.Label()
    Me.lblBottom = New System.Windows.Forms.Label()
    Me.butVerbinden = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'ni
    '
    Me.ni.Icon = CType(resources.GetObject("ni.Icon"), System.Drawing.Icon)
    Me.ni.Text = "selnoTor TAPI-Aktivitätsanzeige"
    Me.ni.Visible = True
    '
    'lblProgramm
    '
    Me.lblProgramm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblProgramm.BackColor = System.Drawing.Color.WhiteSmoke
    Me.lblProgramm.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblProgramm.ForeColor = System.Drawing.Color.RoyalBlue
    Me.lblProgramm.Location = New System.Drawing.Point(1, 22)
    Me.lblProgramm.Name = "lblProgramm"
    Me.lblProgramm.Size = New System.Drawing.Size(408, 23)
    Me.lblProgramm.TabIndex = 0
    Me.lblProgramm.Text = "TAPI-Aktivitätsanzeige"
    Me.lblProgramm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblVersion
    '
    Me.lblVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblVersion.BackColor = System.Drawing.Color.WhiteSmoke
    Me.lblVersion.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblVersion.ForeColor = System.Drawing.Color.RoyalBlue
    Me.lblVersion.Location = New System.Drawing.Point(1, 45)
    Me.lblVersion.Name = "lblVersion"
    Me.lblVersion.Size = New System.Drawing.Size(408, 23)
    Me.lblVersion.TabIndex = 1
    Me.lblVersion.Text = "Version x.x  © 1997-2022 selnoTor software GmbH"
    Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'butBeenden
    '
    Me.butBeenden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butBeenden.BackColor = System.Drawing.SystemColors.Control
    Me.butBeenden.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
    Me.butBeenden.FlatAppearance.BorderSize = 0
    Me.butBeenden.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.butBeenden.Location = New System.Drawing.Point(304, 50)
    Me.butBeenden.Name = "butBeenden"
    Me.butBeenden.Size = New System.Drawing.Size(95, 23)
    Me.butBeenden.TabIndex = 0
    Me.butBeenden.Text = "&Beenden"
    Me.butBeenden.UseVisualStyleBackColor = True
    Me.butBeenden.Visible = False
    '
    'lblBorder
    '
    Me.lblBorder.BackColor = System.Drawing.Color.Transparent
    Me.lblBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblBorder.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblBorder.Location = New System.Drawing.Point(0, 0)
    Me.lblBorder.Name = "lblBorder"
    Me.lblBorder.Size = New System.Drawing.Size(410, 82)
    Me.lblBorder.TabIndex = 3
    '
    'lblStatus
    '
    Me.lblStatus.BackColor = System.Drawing.Color.White
    Me.lblStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblStatus.ForeColor = System.Drawing.Color.Black
    Me.lblStatus.Location = New System.Drawing.Point(20, 87)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(367, 90)
    Me.lblStatus.TabIndex = 4
    Me.lblStatus.Visible = False
    '
    'butEinstellungen
    '
    Me.butEinstellungen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butEinstellungen.BackColor = System.Drawing.SystemColors.Control
    Me.butEinstellungen.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
    Me.butEinstellungen.FlatAppearance.BorderSize = 0
    Me.butEinstellungen.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.butEinstellungen.Location = New System.Drawing.Point(205, 50)
    Me.butEinstellungen.Name = "butEinstellungen"
    Me.butEinstellungen.Size = New System.Drawing.Size(95, 23)
    Me.butEinstellungen.TabIndex = 4
    Me.butEinstellungen.Text = "&Einstellungen"
    Me.butEinstellungen.UseVisualStyleBackColor = True
    Me.butEinstellungen.Visible = False
    '
    'txtTAPIServer
    '
    Me.txtTAPIServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtTAPIServer.ContextMenuStrip = Me.cmStandard
    Me.txtTAPIServer.Location = New System.Drawing.Point(165, 21)
    Me.txtTAPIServer.Name = "txtTAPIServer"
    Me.txtTAPIServer.Size = New System.Drawing.Size(134, 20)
    Me.txtTAPIServer.TabIndex = 1
    Me.txtTAPIServer.Visible = False
    '
    'cmStandard
    '
    Me.cmStandard.Name = "cmStandard"
    Me.cmStandard.Size = New System.Drawing.Size(61, 4)
    '
    'lblTAPIServer
    '
    Me.lblTAPIServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTAPIServer.BackColor = System.Drawing.SystemColors.Control
    Me.lblTAPIServer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTAPIServer.Location = New System.Drawing.Point(67, 18)
    Me.lblTAPIServer.Name = "lblTAPIServer"
    Me.lblTAPIServer.Size = New System.Drawing.Size(92, 23)
    Me.lblTAPIServer.TabIndex = 7
    Me.lblTAPIServer.Text = "TAPI-Server:"
    Me.lblTAPIServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblTAPIServer.Visible = False
    '
    'lblPort
    '
    Me.lblPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblPort.BackColor = System.Drawing.SystemColors.Control
    Me.lblPort.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblPort.Location = New System.Drawing.Point(303, 18)
    Me.lblPort.Name = "lblPort"
    Me.lblPort.Size = New System.Drawing.Size(36, 23)
    Me.lblPort.TabIndex = 9
    Me.lblPort.Text = "Port:"
    Me.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblPort.Visible = False
    '
    'txtPort
    '
    Me.txtPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtPort.Location = New System.Drawing.Point(345, 21)
    Me.txtPort.Name = "txtPort"
    Me.txtPort.ShortcutsEnabled = False
    Me.txtPort.Size = New System.Drawing.Size(53, 20)
    Me.txtPort.TabIndex = 2
    Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.txtPort.Visible = False
    '
    'imlEvents
    '
    Me.imlEvents.ImageStream = CType(resources.GetObject("imlEvents.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imlEvents.TransparentColor = System.Drawing.Color.Transparent
    Me.imlEvents.Images.SetKeyName(0, "info.png")
    Me.imlEvents.Images.SetKeyName(1, "warning.png")
    Me.imlEvents.Images.SetKeyName(2, "error.png")
    '
    'lblEventIcon
    '
    Me.lblEventIcon.BackColor = System.Drawing.Color.White
    Me.lblEventIcon.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblEventIcon.ForeColor = System.Drawing.Color.Black
    Me.lblEventIcon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblEventIcon.ImageList = Me.imlEvents
    Me.lblEventIcon.Location = New System.Drawing.Point(20, 90)
    Me.lblEventIcon.Name = "lblEventIcon"
    Me.lblEventIcon.Size = New System.Drawing.Size(26, 19)
    Me.lblEventIcon.TabIndex = 11
    Me.lblEventIcon.Visible = False
    '
    'lblEvent
    '
    Me.lblEvent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblEvent.BackColor = System.Drawing.Color.White
    Me.lblEvent.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblEvent.ForeColor = System.Drawing.Color.Black
    Me.lblEvent.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.lblEvent.Location = New System.Drawing.Point(43, 93)
    Me.lblEvent.Name = "lblEvent"
    Me.lblEvent.Size = New System.Drawing.Size(346, 40)
    Me.lblEvent.TabIndex = 12
    Me.lblEvent.Visible = False
    '
    'lblInternalNumber
    '
    Me.lblInternalNumber.AutoSize = True
    Me.lblInternalNumber.BackColor = System.Drawing.Color.White
    Me.lblInternalNumber.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblInternalNumber.ForeColor = System.Drawing.Color.Black
    Me.lblInternalNumber.Location = New System.Drawing.Point(322, 87)
    Me.lblInternalNumber.Name = "lblInternalNumber"
    Me.lblInternalNumber.Size = New System.Drawing.Size(78, 13)
    Me.lblInternalNumber.TabIndex = 13
    Me.lblInternalNumber.Text = "Nebenstelle:"
    Me.lblInternalNumber.Visible = False
    '
    'lblEventErrorIcon
    '
    Me.lblEventErrorIcon.BackColor = System.Drawing.Color.White
    Me.lblEventErrorIcon.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblEventErrorIcon.ForeColor = System.Drawing.Color.Black
    Me.lblEventErrorIcon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblEventErrorIcon.ImageList = Me.imlEvents
    Me.lblEventErrorIcon.Location = New System.Drawing.Point(20, 90)
    Me.lblEventErrorIcon.Name = "lblEventErrorIcon"
    Me.lblEventErrorIcon.Size = New System.Drawing.Size(26, 19)
    Me.lblEventErrorIcon.TabIndex = 14
    Me.lblEventErrorIcon.Visible = False
    '
    'lblEventError
    '
    Me.lblEventError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblEventError.BackColor = System.Drawing.Color.White
    Me.lblEventError.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblEventError.ForeColor = System.Drawing.Color.Black
    Me.lblEventError.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.lblEventError.Location = New System.Drawing.Point(43, 93)
    Me.lblEventError.Name = "lblEventError"
    Me.lblEventError.Size = New System.Drawing.Size(346, 40)
    Me.lblEventError.TabIndex = 15
    Me.lblEventError.Visible = False
    '
    'lblLastError
    '
    Me.lblLastError.AutoSize = True
    Me.lblLastError.BackColor = System.Drawing.Color.White
    Me.lblLastError.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLastError.ForeColor = System.Drawing.Color.Black
    Me.lblLastError.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.lblLastError.Location = New System.Drawing.Point(20, 49)
    Me.lblLastError.Name = "lblLastError"
    Me.lblLastError.Size = New System.Drawing.Size(126, 13)
    Me.lblLastError.TabIndex = 16
    Me.lblLastError.Text = "letzte Fehlermeldung"
    Me.lblLastError.Visible = False
    '
    'lblLineError
    '
    Me.lblLineError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblLineError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblLineError.Font = New System.Drawing.Font("Microsoft Sans Serif", 3.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLineError.Location = New System.Drawing.Point(21, 85)
    Me.lblLineError.Name = "lblLineError"
    Me.lblLineError.Size = New System.Drawing.Size(368, 1)
    Me.lblLineError.TabIndex = 17
    Me.lblLineError.Visible = False
    '
    'lblTop
    '
    Me.lblTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTop.BackColor = System.Drawing.Color.White
    Me.lblTop.Location = New System.Drawing.Point(1, 82)
    Me.lblTop.Name = "lblTop"
    Me.lblTop.Size = New System.Drawing.Size(408, 200)
    Me.lblTop.TabIndex = 18
    '
    'lblBottom
    '
    Me.lblBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblBottom.BackColor = System.Drawing.SystemColors.Control
    Me.lblBottom.Location = New System.Drawing.Point(1, 16)
    Me.lblBottom.Name = "lblBottom"
    Me.lblBottom.Size = New System.Drawing.Size(408, 65)
    Me.lblBottom.TabIndex = 19
    Me.lblBottom.Visible = False
    '
    'butVerbinden
    '
    Me.butVerbinden.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butVerbinden.BackColor = System.Drawing.SystemColors.Control
    Me.butVerbinden.Enabled = False
    Me.butVerbinden.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
    Me.butVerbinden.FlatAppearance.BorderSize = 0
    Me.butVerbinden.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.butVerbinden.Location = New System.Drawing.Point(106, 50)
    Me.butVerbinden.Name = "butVerbinden"
    Me.butVerbinden.Size = New System.Drawing.Size(95, 23)
    Me.butVerbinden.TabIndex = 3
    Me.butVerbinden.Text = "&Verbinden"
    Me.butVerbinden.UseVisualStyleBackColor = True
    Me.butVerbinden.Visible = False
    '
    'frmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.WhiteSmoke
    Me.ClientSize = New System.Drawing.Size(410, 82)
    Me.Controls.Add(Me.butVerbinden)
    Me.Controls.Add(Me.lblInternalNumber)
    Me.Controls.Add(Me.lblPort)
    Me.Controls.Add(Me.lblTAPIServer)
    Me.Controls.Add(Me.txtPort)
    Me.Controls.Add(Me.txtTAPIServer)
    Me.Controls.Add(Me.lblVersion)
    Me.Controls.Add(Me.lblProgramm)
    Me.Controls.Add(Me.butBeenden)
    Me.Controls.Add(Me.lblLineError)
    Me.Controls.Add(Me.lblEventErrorIcon)
    Me.Controls.Add(Me.lblEventIcon)
    Me.Controls.Add(Me.butEinstellungen)
    Me.Controls.Add(Me.lblStatus)
    Me.Controls.Add(Me.lblBottom)
    Me.Controls.Add(Me.lblLastError)
    Me.Controls.Add(Me.lblEventError)
    Me.Controls.Add(Me.lblEvent)
    Me.Controls.Add(Me.lblTop)
    Me.Controls.Add(Me.lblBorder)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmMain"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "selnoTor TAPI Activity Monitor"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ni As System.Windows.Forms.NotifyIcon
  Friend WithEvents lblProgramm As System.Windows.Forms.Label
  Friend WithEvents lblVersion As System.Windows.Forms.Label
  Friend WithEvents butBeenden As System.Windows.Forms.Button
  Friend WithEvents lblBorder As System.Windows.Forms.Label
  Friend WithEvents lblStatus As System.Windows.Forms.Label
  Friend WithEvents butEinstellungen As System.Windows.Forms.Button
  Friend WithEvents txtTAPIServer As System.Windows.Forms.TextBox
  Friend WithEvents lblTAPIServer As System.Windows.Forms.Label
  Friend WithEvents lblPort As System.Windows.Forms.Label
  Friend WithEvents txtPort As System.Windows.Forms.TextBox
  Friend WithEvents imlEvents As System.Windows.Forms.ImageList
  Friend WithEvents lblEventIcon As System.Windows.Forms.Label
  Friend WithEvents lblEvent As System.Windows.Forms.Label
  Friend WithEvents lblInternalNumber As System.Windows.Forms.Label
  Friend WithEvents lblEventErrorIcon As System.Windows.Forms.Label
  Friend WithEvents lblEventError As System.Windows.Forms.Label
  Friend WithEvents lblLastError As System.Windows.Forms.Label
  Friend WithEvents lblLineError As System.Windows.Forms.Label
  Friend WithEvents lblTop As System.Windows.Forms.Label
  Friend WithEvents lblBottom As System.Windows.Forms.Label
  Friend WithEvents butVerbinden As System.Windows.Forms.Button
  Friend WithEvents cmStandard As System.Windows.Forms.ContextMenuStrip

End Class
