''' <summary>
''' The SEPA B2B direct-debit variant of frmDiscoBanco (option 1): the same pain.008.001.02
''' remittance file, with "B2B" as the local instrument (PmtTpInf.LclInstrm) in place of the
''' CORE/COR1 choice. Everything else is frmDiscoBanco's own code.
''' </summary>
Public Class frmDiscoBancoB2B

    ''' <summary>
    ''' Runs after frmDiscoBanco's Load, which selects CORE, and leaves B2B as the only scheme.
    ''' </summary>
    Private Sub frmDiscoBancoB2B_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbCORE.Items.Clear()
        cmbCORE.Items.Add("B2B")
        cmbCORE.SelectedIndex = 0
    End Sub
End Class
