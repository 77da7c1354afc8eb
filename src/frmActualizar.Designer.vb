<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActualizar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActualizar))
        Me.txtSecreto = New System.Windows.Forms.Label()
        Me.LinkUpdater = New System.Windows.Forms.LinkLabel()
        Me.LinkPanel = New System.Windows.Forms.LinkLabel()
        Me.LinkDescarga = New System.Windows.Forms.LinkLabel()
        Me.btnSalir = New System.Windows.Forms.Button()
        Me.LinkGas = New System.Windows.Forms.LinkLabel()
        Me.txtVersion = New System.Windows.Forms.Label()
        Me.LinkBrivedor = New System.Windows.Forms.LinkLabel()
        Me.LinkCopiador = New System.Windows.Forms.LinkLabel()
        Me.chkVersion = New System.Windows.Forms.CheckBox()
        Me.LinkInformes = New System.Windows.Forms.LinkLabel()
        Me.LinkMTH = New System.Windows.Forms.LinkLabel()
        Me.LinkBuscador = New System.Windows.Forms.LinkLabel()
        Me.LinkRemoto = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'txtSecreto
        '
        Me.txtSecreto.AutoSize = True
        Me.txtSecreto.BackColor = System.Drawing.Color.Transparent
        Me.txtSecreto.Location = New System.Drawing.Point(63, 33)
        Me.txtSecreto.Name = "txtSecreto"
        Me.txtSecreto.Size = New System.Drawing.Size(10, 13)
        Me.txtSecreto.TabIndex = 68
        Me.txtSecreto.Text = "."
        '
        'LinkUpdater
        '
        Me.LinkUpdater.AutoSize = True
        Me.LinkUpdater.BackColor = System.Drawing.Color.Transparent
        Me.LinkUpdater.Enabled = False
        Me.LinkUpdater.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkUpdater.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkUpdater.LinkColor = System.Drawing.Color.Gold
        Me.LinkUpdater.Location = New System.Drawing.Point(19, 93)
        Me.LinkUpdater.Name = "LinkUpdater"
        Me.LinkUpdater.Size = New System.Drawing.Size(110, 13)
        Me.LinkUpdater.TabIndex = 66
        Me.LinkUpdater.TabStop = True
        Me.LinkUpdater.Text = "Subir Actuali&zador"
        Me.LinkUpdater.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LinkUpdater.Visible = False
        '
        'LinkPanel
        '
        Me.LinkPanel.AutoSize = True
        Me.LinkPanel.BackColor = System.Drawing.Color.Transparent
        Me.LinkPanel.Enabled = False
        Me.LinkPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkPanel.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkPanel.LinkColor = System.Drawing.Color.Gold
        Me.LinkPanel.Location = New System.Drawing.Point(19, 63)
        Me.LinkPanel.Name = "LinkPanel"
        Me.LinkPanel.Size = New System.Drawing.Size(103, 13)
        Me.LinkPanel.TabIndex = 65
        Me.LinkPanel.TabStop = True
        Me.LinkPanel.Text = "Subir PRIVERIO &Panel"
        Me.LinkPanel.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LinkPanel.Visible = False
        '
        'LinkDescarga
        '
        Me.LinkDescarga.BackColor = System.Drawing.Color.Transparent
        Me.LinkDescarga.DisabledLinkColor = System.Drawing.Color.OliveDrab
        Me.LinkDescarga.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkDescarga.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkDescarga.LinkColor = System.Drawing.Color.DarkOrange
        Me.LinkDescarga.Location = New System.Drawing.Point(38, 16)
        Me.LinkDescarga.Name = "LinkDescarga"
        Me.LinkDescarga.Size = New System.Drawing.Size(211, 24)
        Me.LinkDescarga.TabIndex = 64
        Me.LinkDescarga.TabStop = True
        Me.LinkDescarga.Text = "&Actualizar Panel PRIVERIO"
        Me.LinkDescarga.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSalir
        '
        Me.btnSalir.BackColor = System.Drawing.Color.Transparent
        Me.btnSalir.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSalir.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir.FlatAppearance.BorderSize = 0
        Me.btnSalir.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnSalir.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnSalir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSalir.Image = My.Resources.Resources.icocerrar32
        Me.btnSalir.Location = New System.Drawing.Point(281, 4)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(32, 32)
        Me.btnSalir.TabIndex = 63
        Me.btnSalir.UseVisualStyleBackColor = False
        Me.btnSalir.Visible = False
        '
        'LinkGas
        '
        Me.LinkGas.AutoSize = True
        Me.LinkGas.BackColor = System.Drawing.Color.Transparent
        Me.LinkGas.Enabled = False
        Me.LinkGas.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkGas.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkGas.LinkColor = System.Drawing.Color.DodgerBlue
        Me.LinkGas.Location = New System.Drawing.Point(182, 153)
        Me.LinkGas.Name = "LinkGas"
        Me.LinkGas.Size = New System.Drawing.Size(116, 13)
        Me.LinkGas.TabIndex = 69
        Me.LinkGas.TabStop = True
        Me.LinkGas.Text = "Subir Certificados Telneza"
        Me.LinkGas.Visible = False
        '
        'txtVersion
        '
        Me.txtVersion.AutoSize = True
        Me.txtVersion.BackColor = System.Drawing.Color.Transparent
        Me.txtVersion.ForeColor = System.Drawing.Color.SlateBlue
        Me.txtVersion.Location = New System.Drawing.Point(12, 184)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(46, 13)
        Me.txtVersion.TabIndex = 70
        Me.txtVersion.Text = "23.1220"
        '
        'LinkBrivedor
        '
        Me.LinkBrivedor.AutoSize = True
        Me.LinkBrivedor.BackColor = System.Drawing.Color.Transparent
        Me.LinkBrivedor.Enabled = False
        Me.LinkBrivedor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkBrivedor.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkBrivedor.LinkColor = System.Drawing.Color.DodgerBlue
        Me.LinkBrivedor.Location = New System.Drawing.Point(188, 111)
        Me.LinkBrivedor.Name = "LinkBrivedor"
        Me.LinkBrivedor.Size = New System.Drawing.Size(110, 13)
        Me.LinkBrivedor.TabIndex = 71
        Me.LinkBrivedor.TabStop = True
        Me.LinkBrivedor.Text = "Subir Copias Brivedor"
        Me.LinkBrivedor.Visible = False
        '
        'LinkCopiador
        '
        Me.LinkCopiador.AutoSize = True
        Me.LinkCopiador.BackColor = System.Drawing.Color.Transparent
        Me.LinkCopiador.Enabled = False
        Me.LinkCopiador.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkCopiador.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkCopiador.LinkColor = System.Drawing.Color.DodgerBlue
        Me.LinkCopiador.Location = New System.Drawing.Point(187, 90)
        Me.LinkCopiador.Name = "LinkCopiador"
        Me.LinkCopiador.Size = New System.Drawing.Size(111, 13)
        Me.LinkCopiador.TabIndex = 72
        Me.LinkCopiador.TabStop = True
        Me.LinkCopiador.Text = "Subir &Norravex As Garvenia"
        Me.LinkCopiador.Visible = False
        '
        'chkVersion
        '
        Me.chkVersion.BackColor = System.Drawing.Color.Transparent
        Me.chkVersion.CheckAlign = System.Drawing.ContentAlignment.BottomRight
        Me.chkVersion.Checked = True
        Me.chkVersion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVersion.Enabled = False
        Me.chkVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkVersion.ForeColor = System.Drawing.Color.SlateGray
        Me.chkVersion.Location = New System.Drawing.Point(205, 181)
        Me.chkVersion.Name = "chkVersion"
        Me.chkVersion.Size = New System.Drawing.Size(107, 16)
        Me.chkVersion.TabIndex = 73
        Me.chkVersion.Text = "Actualizar &Versión"
        Me.chkVersion.UseVisualStyleBackColor = False
        '
        'LinkInformes
        '
        Me.LinkInformes.AutoSize = True
        Me.LinkInformes.BackColor = System.Drawing.Color.Transparent
        Me.LinkInformes.Enabled = False
        Me.LinkInformes.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkInformes.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkInformes.LinkColor = System.Drawing.Color.DodgerBlue
        Me.LinkInformes.Location = New System.Drawing.Point(187, 132)
        Me.LinkInformes.Name = "LinkInformes"
        Me.LinkInformes.Size = New System.Drawing.Size(111, 13)
        Me.LinkInformes.TabIndex = 74
        Me.LinkInformes.TabStop = True
        Me.LinkInformes.Text = "Subir &Marina Soportes"
        Me.LinkInformes.Visible = False
        '
        'LinkMTH
        '
        Me.LinkMTH.AutoSize = True
        Me.LinkMTH.BackColor = System.Drawing.Color.Transparent
        Me.LinkMTH.Enabled = False
        Me.LinkMTH.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkMTH.LinkColor = System.Drawing.Color.DodgerBlue
        Me.LinkMTH.Location = New System.Drawing.Point(231, 69)
        Me.LinkMTH.Name = "LinkMTH"
        Me.LinkMTH.Size = New System.Drawing.Size(67, 13)
        Me.LinkMTH.TabIndex = 75
        Me.LinkMTH.TabStop = True
        Me.LinkMTH.Text = "Subir M.T.H."
        Me.LinkMTH.Visible = False
        '
        'LinkBuscador
        '
        Me.LinkBuscador.AutoSize = True
        Me.LinkBuscador.BackColor = System.Drawing.Color.Transparent
        Me.LinkBuscador.Enabled = False
        Me.LinkBuscador.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkBuscador.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkBuscador.LinkColor = System.Drawing.Color.Gold
        Me.LinkBuscador.Location = New System.Drawing.Point(19, 123)
        Me.LinkBuscador.Name = "LinkBuscador"
        Me.LinkBuscador.Size = New System.Drawing.Size(133, 13)
        Me.LinkBuscador.TabIndex = 76
        Me.LinkBuscador.TabStop = True
        Me.LinkBuscador.Text = "Subir &IES Welratro"
        Me.LinkBuscador.Visible = False
        '
        'LinkRemoto
        '
        Me.LinkRemoto.AutoSize = True
        Me.LinkRemoto.BackColor = System.Drawing.Color.Transparent
        Me.LinkRemoto.Enabled = False
        Me.LinkRemoto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkRemoto.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkRemoto.LinkColor = System.Drawing.Color.Gold
        Me.LinkRemoto.Location = New System.Drawing.Point(19, 153)
        Me.LinkRemoto.Name = "LinkRemoto"
        Me.LinkRemoto.Size = New System.Drawing.Size(126, 13)
        Me.LinkRemoto.TabIndex = 77
        Me.LinkRemoto.TabStop = True
        Me.LinkRemoto.Text = "Subir Cliente Remoto"
        Me.LinkRemoto.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LinkRemoto.Visible = False
        '
        'frmActualizar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.BackgroundImage = My.Resources.Resources.formfondo
        Me.CancelButton = Me.btnSalir
        Me.ClientSize = New System.Drawing.Size(320, 205)
        Me.ControlBox = False
        Me.Controls.Add(Me.LinkRemoto)
        Me.Controls.Add(Me.LinkBuscador)
        Me.Controls.Add(Me.LinkMTH)
        Me.Controls.Add(Me.LinkInformes)
        Me.Controls.Add(Me.chkVersion)
        Me.Controls.Add(Me.LinkCopiador)
        Me.Controls.Add(Me.LinkBrivedor)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.LinkGas)
        Me.Controls.Add(Me.txtSecreto)
        Me.Controls.Add(Me.LinkUpdater)
        Me.Controls.Add(Me.LinkPanel)
        Me.Controls.Add(Me.LinkDescarga)
        Me.Controls.Add(Me.btnSalir)
        Me.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmActualizar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Actualizador PRIVERIO"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSecreto As System.Windows.Forms.Label
    Friend WithEvents LinkUpdater As LinkLabel
    Friend WithEvents LinkPanel As LinkLabel
    Friend WithEvents LinkDescarga As LinkLabel
    Friend WithEvents btnSalir As Button
    Friend WithEvents LinkGas As LinkLabel
    Friend WithEvents txtVersion As Label
    Friend WithEvents LinkBrivedor As LinkLabel
    Friend WithEvents LinkCopiador As LinkLabel
    Friend WithEvents chkVersion As CheckBox
    Friend WithEvents LinkInformes As LinkLabel
    Friend WithEvents LinkMTH As LinkLabel
    Friend WithEvents LinkBuscador As LinkLabel
    Friend WithEvents LinkRemoto As LinkLabel
End Class
