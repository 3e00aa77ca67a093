''' <summary>
''' frmTPLiquiDesvios (option 53) for the clients whose plan type has kwhControl set, the join of
''' frmTPConsulTarifaPlanaResumidaControl (option 93). Everything else is frmTPLiquiDesvios's own
''' code.
''' </summary>
Public Class frmTPLiquiDesviosControl

    Protected Overrides ReadOnly Property SoloControl As Boolean
        Get
            Return True
        End Get
    End Property
End Class
