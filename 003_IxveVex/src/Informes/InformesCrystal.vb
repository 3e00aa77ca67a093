Imports CrystalDecisions.CrystalReports.Engine

' Typed report classes in the form crInformeLiqui shows: each names its embedded report
' "IxveVex.<name>.rpt" (Informes\<name>.rpt). The report layouts are lost, so those
' resources are blank placeholders.

Public Class crTPResumida
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPResumida.rpt"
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
            Return "IxveVex.crTPResumida.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPResumidaControl
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPResumidaControl.rpt"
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
            Return "IxveVex.crTPResumidaControl.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crConsulFacturas
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crConsulFacturas.rpt"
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
            Return "IxveVex.crConsulFacturas.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crConsulFacturas560
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crConsulFacturas560.rpt"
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
            Return "IxveVex.crConsulFacturas560.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crMoviEco
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crMoviEco.rpt"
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
            Return "IxveVex.crMoviEco.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class CrMantExenciones
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "CrMantExenciones.rpt"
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
            Return "IxveVex.CrMantExenciones.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPApliTarifaPlanaFacturas
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPApliTarifaPlanaFacturas.rpt"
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
            Return "IxveVex.crTPApliTarifaPlanaFacturas.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPApliTarifaPlanaFacturasControl
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPApliTarifaPlanaFacturasControl.rpt"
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
            Return "IxveVex.crTPApliTarifaPlanaFacturasControl.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPConsulFacturaBaseILiqui
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPConsulFacturaBaseILiqui.rpt"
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
            Return "IxveVex.crTPConsulFacturaBaseILiqui.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPConsulLiquiFacturas
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPConsulLiquiFacturas.rpt"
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
            Return "IxveVex.crTPConsulLiquiFacturas.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPConsulRecibosLiqui
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPConsulRecibosLiqui.rpt"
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
            Return "IxveVex.crTPConsulRecibosLiqui.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crConsultaConsumosSinPerfilar
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crConsultaConsumosSinPerfilar.rpt"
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
            Return "IxveVex.crConsultaConsumosSinPerfilar.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPDetallada
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPDetallada.rpt"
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
            Return "IxveVex.crTPDetallada.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPDetalladaControl
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPDetalladaControl.rpt"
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
            Return "IxveVex.crTPDetalladaControl.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPLiquiDesvios
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPLiquiDesvios.rpt"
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
            Return "IxveVex.crTPLiquiDesvios.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPLiquiDesviosControl
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPLiquiDesviosControl.rpt"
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
            Return "IxveVex.crTPLiquiDesviosControl.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class crTPTablaClientes
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            Return "crTPTablaClientes.rpt"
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
            Return "IxveVex.crTPTablaClientes.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class
