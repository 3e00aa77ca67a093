<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTPLiquiDesviosControl
    Inherits frmTPLiquiDesvios

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Label9
        '
        Me.Label9.Text = "Liquidación Desvíos Tarifa Plana Control"
        '
        'frmTPLiquiDesviosControl
        '
        Me.Name = "frmTPLiquiDesviosControl"
        Me.Text = "Liquidación Desvíos Tarifa Plana Control"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
