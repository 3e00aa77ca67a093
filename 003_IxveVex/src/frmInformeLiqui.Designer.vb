<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInformeLiqui
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Visualizar = New System.Windows.Forms.ToolStripButton()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblEjer = New System.Windows.Forms.Label()
        Me.lblPer = New System.Windows.Forms.Label()
        Me.lblCom = New System.Windows.Forms.Label()
        Me.txtEjer = New System.Windows.Forms.TextBox()
        Me.txtPer = New System.Windows.Forms.TextBox()
        Me.cbCom = New System.Windows.Forms.ComboBox()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Visualizar, Me.Imprimir, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1063, 39)
        Me.ToolBar.TabIndex = 0
        '
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(60, 36)
        Me.Visualizar.Text = "Visualizar"
        '
        'Imprimir
        '
        Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.Size = New System.Drawing.Size(60, 36)
        Me.Imprimir.Text = "Imprimir"
        '
        'Salir
        '
        Me.Salir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(60, 36)
        Me.Salir.Text = "Salir"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.AliceBlue
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(12, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Informe Liquidación Impuesto Eléctrico"
        '
        'lblEjer
        '
        Me.lblEjer.AutoSize = True
        Me.lblEjer.Location = New System.Drawing.Point(12, 90)
        Me.lblEjer.Name = "lblEjer"
        Me.lblEjer.Text = "Ejercicio"
        '
        'txtEjer
        '
        Me.txtEjer.Location = New System.Drawing.Point(12, 106)
        Me.txtEjer.MaxLength = 4
        Me.txtEjer.Name = "txtEjer"
        Me.txtEjer.Size = New System.Drawing.Size(60, 20)
        Me.txtEjer.TabIndex = 1
        '
        'lblPer
        '
        Me.lblPer.AutoSize = True
        Me.lblPer.Location = New System.Drawing.Point(80, 90)
        Me.lblPer.Name = "lblPer"
        Me.lblPer.Text = "Periodo"
        '
        'txtPer
        '
        Me.txtPer.Location = New System.Drawing.Point(80, 106)
        Me.txtPer.MaxLength = 2
        Me.txtPer.Name = "txtPer"
        Me.txtPer.Size = New System.Drawing.Size(40, 20)
        Me.txtPer.TabIndex = 2
        '
        'lblCom
        '
        Me.lblCom.AutoSize = True
        Me.lblCom.Location = New System.Drawing.Point(128, 90)
        Me.lblCom.Name = "lblCom"
        Me.lblCom.Text = "Comunidad"
        '
        'cbCom
        '
        Me.cbCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCom.Location = New System.Drawing.Point(128, 106)
        Me.cbCom.Name = "cbCom"
        Me.cbCom.Size = New System.Drawing.Size(250, 21)
        Me.cbCom.TabIndex = 3
        '
        'gridDatos
        '
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.Location = New System.Drawing.Point(12, 140)
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.Size = New System.Drawing.Size(1039, 354)
        Me.gridDatos.TabIndex = 4
        '
        'crv
        '
        Me.crv.ActiveViewIndex = -1
        Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crv.Location = New System.Drawing.Point(925, 42)
        Me.crv.Name = "crv"
        Me.crv.ShowGroupTreeButton = False
        Me.crv.Size = New System.Drawing.Size(64, 61)
        Me.crv.TabIndex = 5
        Me.crv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.crv.Visible = False
        '
        'frmInformeLiqui
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1063, 506)
        Me.Controls.Add(Me.crv)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.lblEjer)
        Me.Controls.Add(Me.lblPer)
        Me.Controls.Add(Me.lblCom)
        Me.Controls.Add(Me.txtEjer)
        Me.Controls.Add(Me.txtPer)
        Me.Controls.Add(Me.cbCom)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "frmInformeLiqui"
        Me.Text = "Informe Liquidación"
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblEjer As System.Windows.Forms.Label
    Friend WithEvents lblPer As System.Windows.Forms.Label
    Friend WithEvents lblCom As System.Windows.Forms.Label
    Friend WithEvents txtEjer As System.Windows.Forms.TextBox
    Friend WithEvents txtPer As System.Windows.Forms.TextBox
    Friend WithEvents cbCom As System.Windows.Forms.ComboBox
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents crv As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class
