<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArrancadorDepurando
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblEmpresa = New System.Windows.Forms.Label()
        Me.txtEmpresa = New System.Windows.Forms.TextBox()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.txtUsuario = New System.Windows.Forms.TextBox()
        Me.lblOpcion = New System.Windows.Forms.Label()
        Me.txtOpcion = New System.Windows.Forms.TextBox()
        Me.lblCoD = New System.Windows.Forms.Label()
        Me.cmbCoD = New System.Windows.Forms.ComboBox()
        Me.lblParametros = New System.Windows.Forms.Label()
        Me.txtParametros = New System.Windows.Forms.TextBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        Me.lblEmpresa.Location = New System.Drawing.Point(12, 15)
        Me.lblEmpresa.Size = New System.Drawing.Size(100, 20)
        Me.lblEmpresa.Text = "Empresa"
        Me.txtEmpresa.Location = New System.Drawing.Point(120, 12)
        Me.txtEmpresa.Size = New System.Drawing.Size(250, 20)
        Me.txtEmpresa.Text = "1"
        '
        Me.lblUsuario.Location = New System.Drawing.Point(12, 41)
        Me.lblUsuario.Size = New System.Drawing.Size(100, 20)
        Me.lblUsuario.Text = "Usuario"
        Me.txtUsuario.Location = New System.Drawing.Point(120, 38)
        Me.txtUsuario.Size = New System.Drawing.Size(250, 20)
        '
        Me.lblOpcion.Location = New System.Drawing.Point(12, 67)
        Me.lblOpcion.Size = New System.Drawing.Size(100, 20)
        Me.lblOpcion.Text = "Opción"
        Me.txtOpcion.Location = New System.Drawing.Point(120, 64)
        Me.txtOpcion.Size = New System.Drawing.Size(250, 20)
        '
        Me.lblCoD.Location = New System.Drawing.Point(12, 93)
        Me.lblCoD.Size = New System.Drawing.Size(100, 20)
        Me.lblCoD.Text = "C / D / G"
        Me.cmbCoD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCoD.Items.AddRange(New Object() {"C", "D", "G"})
        Me.cmbCoD.Location = New System.Drawing.Point(120, 90)
        Me.cmbCoD.Size = New System.Drawing.Size(60, 21)
        Me.cmbCoD.SelectedIndex = 0
        '
        Me.lblParametros.Location = New System.Drawing.Point(12, 119)
        Me.lblParametros.Size = New System.Drawing.Size(100, 20)
        Me.lblParametros.Text = "Parámetros"
        Me.txtParametros.Location = New System.Drawing.Point(120, 116)
        Me.txtParametros.Size = New System.Drawing.Size(250, 20)
        '
        Me.btnAceptar.Location = New System.Drawing.Point(295, 148)
        Me.btnAceptar.Size = New System.Drawing.Size(75, 25)
        Me.btnAceptar.Text = "Aceptar"
        '
        Me.AcceptButton = Me.btnAceptar
        Me.ClientSize = New System.Drawing.Size(384, 185)
        Me.Controls.Add(Me.lblEmpresa)
        Me.Controls.Add(Me.txtEmpresa)
        Me.Controls.Add(Me.lblUsuario)
        Me.Controls.Add(Me.txtUsuario)
        Me.Controls.Add(Me.lblOpcion)
        Me.Controls.Add(Me.txtOpcion)
        Me.Controls.Add(Me.lblCoD)
        Me.Controls.Add(Me.cmbCoD)
        Me.Controls.Add(Me.lblParametros)
        Me.Controls.Add(Me.txtParametros)
        Me.Controls.Add(Me.btnAceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmArrancadorDepurando"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Arranque en depuración"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblEmpresa As System.Windows.Forms.Label
    Friend WithEvents txtEmpresa As System.Windows.Forms.TextBox
    Friend WithEvents lblUsuario As System.Windows.Forms.Label
    Friend WithEvents txtUsuario As System.Windows.Forms.TextBox
    Friend WithEvents lblOpcion As System.Windows.Forms.Label
    Friend WithEvents txtOpcion As System.Windows.Forms.TextBox
    Friend WithEvents lblCoD As System.Windows.Forms.Label
    Friend WithEvents cmbCoD As System.Windows.Forms.ComboBox
    Friend WithEvents lblParametros As System.Windows.Forms.Label
    Friend WithEvents txtParametros As System.Windows.Forms.TextBox
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
End Class
