Imports CrystalDecisions.CrystalReports.Engine

' Typed report classes in the form crInformeLiqui shows: each names its embedded report
' "IxveVex.<name>.rpt" (Informes\<name>.rpt). The report layouts are lost, so those
' resources are blank placeholders.

''' <summary>Base of the typed reports below: their resource names follow from the class name, as crInformeLiqui spells them out.</summary>
Public MustInherit Class InformeIncrustado
    Inherits ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return Me.GetType().Name & ".rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            Return "IxveVex." & Me.GetType().Name & ".rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPResumida
    Inherits InformeIncrustado
End Class

Public Class crTPResumidaControl
    Inherits InformeIncrustado
End Class

Public Class crConsulFacturas
    Inherits InformeIncrustado
End Class

Public Class crConsulFacturas560
    Inherits InformeIncrustado
End Class

Public Class crMoviEco
    Inherits InformeIncrustado
End Class

Public Class CrMantExenciones
    Inherits InformeIncrustado
End Class

Public Class crTPApliTarifaPlanaFacturas
    Inherits InformeIncrustado
End Class

Public Class crTPApliTarifaPlanaFacturasControl
    Inherits InformeIncrustado
End Class

Public Class crTPConsulFacturaBaseILiqui
    Inherits InformeIncrustado
End Class

Public Class crTPConsulLiquiFacturas
    Inherits InformeIncrustado
End Class

Public Class crTPConsulRecibosLiqui
    Inherits InformeIncrustado
End Class

Public Class crConsultaConsumosSinPerfilar
    Inherits InformeIncrustado
End Class

Public Class crTPDetallada
    Inherits InformeIncrustado
End Class

Public Class crTPDetalladaControl
    Inherits InformeIncrustado
End Class

Public Class crTPLiquiDesvios
    Inherits InformeIncrustado
End Class

Public Class crTPLiquiDesviosControl
    Inherits InformeIncrustado
End Class

Public Class crTPTablaClientes
    Inherits InformeIncrustado
End Class
