<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiscoBancoB2B
    Inherits frmDiscoBanco

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmDiscoBancoB2B
        '
        Me.Name = "frmDiscoBancoB2B"
        Me.Text = "Creación DISCO para BANCO Norma SEPA B2B"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
