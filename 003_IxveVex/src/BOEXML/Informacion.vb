' ITC/606/2011 consumer-price report classes (XmlBOE, option 12): one root class per report, each
' created with its EMPRESA, band and NOTIFICACION blocks in place, as the builders fill them without
' creating them. Element names are the property names; band figures are typed Object as in the
' existing InformacionDBANDASMLBanda_* classes.

Namespace BOEXML

    ''' <summary>
    ''' Each new root gets its own EMPRESA, band and NOTIFICACION instances, so two reports never
    ''' share a block. A builder can write a path such as report.BANDASML.Banda_IA.NCLIENTES at
    ''' once; assigning Nothing to any block makes such a path fail.
    ''' </summary>
    Public Class Informacion
        Public Property EMPRESA As New InformacionEMPRESA
        Public Property BANDASML As New InformacionBANDASML
        Public Property NOTIFICACION As New InformacionNOTIFICACION
    End Class

    ''' <summary>
    ''' Same three blocks as Informacion, but its BANDASML block holds the six bands DA to DE
    ''' instead of the seven bands IA to IG.
    ''' </summary>
    Public Class InformacionD
        Public Property EMPRESA As New InformacionEMPRESA
        Public Property BANDASML As New InformacionDBANDASML
        Public Property NOTIFICACION As New InformacionNOTIFICACION
    End Class

    ''' <summary>
    ''' Same EMPRESA and NOTIFICACION blocks as the other roots; only the name and type of the band
    ''' block differ.
    ''' </summary>
    Public Class InformacionT
        Public Property EMPRESA As New InformacionEMPRESA
        Public Property BANDASDOMESTICOTUR As New InformacionTBANDASDOMESTICOTUR
        Public Property NOTIFICACION As New InformacionNOTIFICACION
    End Class

    ''' <summary>
    ''' Mirrors InformacionT: the block name adds an S (BANDASDOMESTICOSTUR), and its band class has
    ''' POTENCIAC where InformacionT's band class has POTENCIAF.
    ''' </summary>
    Public Class InformacionST
        Public Property EMPRESA As New InformacionEMPRESA
        Public Property BANDASDOMESTICOSTUR As New InformacionSTBANDASDOMESTICOSTUR
        Public Property NOTIFICACION As New InformacionNOTIFICACION
    End Class

    ''' <summary>
    ''' Annual counterpart with the seven bands IA to IG, each holding six annual figures.
    ''' </summary>
    Public Class InformacionIndustrialA
        Public Property EMPRESA As New InformacionEMPRESA
        Public Property BANDASINDUSTRIALANUAL As New InformacionIndustrialABANDASINDUSTRIALANUAL
        Public Property NOTIFICACION As New InformacionNOTIFICACION
    End Class

    ''' <summary>
    ''' Annual counterpart with the six bands DA to DE.
    ''' </summary>
    Public Class InformacionDomesticoA
        Public Property EMPRESA As New InformacionEMPRESA
        Public Property BANDASDOMESTICOANUAL As New InformacionDomesticoABANDASDOMESTICOANUAL
        Public Property NOTIFICACION As New InformacionNOTIFICACION
    End Class

    ''' <summary>
    ''' Identity fields RAZON_SOCIAL, CIF and VAT come first, then the same address and contact
    ''' fields that InformacionNOTIFICACION holds. Every field starts as Nothing until a builder
    ''' sets it.
    ''' </summary>
    Public Class InformacionEMPRESA
        Public Property PAIS As String
        Public Property RAZON_SOCIAL As String
        Public Property CIF As String
        Public Property VAT As String
        Public Property DOMICILIO As String
        Public Property DIRECCION As String
        Public Property CODIGO_POSTAL As String
        Public Property PROVINCIA As String
        Public Property MUNICIPIO As String
        Public Property TELEFONO As String
        Public Property FAX As String
        Public Property MOVIL As String
        Public Property E_MAIL As String
    End Class

    ''' <summary>
    ''' Holds the address and contact fields of InformacionEMPRESA in the same order, without the
    ''' three identity fields. The two classes are separate, so a field added to one does not appear
    ''' in the other.
    ''' </summary>
    Public Class InformacionNOTIFICACION
        Public Property PAIS As String
        Public Property DOMICILIO As String
        Public Property DIRECCION As String
        Public Property CODIGO_POSTAL As String
        Public Property PROVINCIA As String
        Public Property MUNICIPIO As String
        Public Property TELEFONO As String
        Public Property FAX As String
        Public Property MOVIL As String
        Public Property E_MAIL As String
    End Class

    ''' <summary>
    ''' All seven bands share one class, so a field added to InformacionBANDASMLBanda appears in
    ''' every band at once.
    ''' </summary>
    Public Class InformacionBANDASML
        Public Property Banda_IA As New InformacionBANDASMLBanda
        Public Property Banda_IB As New InformacionBANDASMLBanda
        Public Property Banda_IC As New InformacionBANDASMLBanda
        Public Property Banda_ID As New InformacionBANDASMLBanda
        Public Property Banda_IE As New InformacionBANDASMLBanda
        Public Property Banda_IF As New InformacionBANDASMLBanda
        Public Property Banda_IG As New InformacionBANDASMLBanda
    End Class

    ''' <summary>
    ''' Unlike the other band blocks, each band here has a class of its own, so one band's fields
    ''' can change without touching the rest. Banda_DE is the only one tied to another band's class,
    ''' through inheritance from Banda_DA.
    ''' </summary>
    Public Class InformacionDBANDASML
        Public Property Banda_DA As New InformacionDBANDASMLBanda_DA
        Public Property Banda_DB As New InformacionDBANDASMLBanda_DB
        Public Property Banda_DC As New InformacionDBANDASMLBanda_DC
        Public Property Banda_DD1 As New InformacionDBANDASMLBanda_DD1
        Public Property Banda_DD2 As New InformacionDBANDASMLBanda_DD2
        Public Property Banda_DE As New InformacionDBANDASMLBanda_DE
    End Class

    ''' <summary>
    ''' The D range has six bands because DD is split into DD1 and DD2. All six share one class.
    ''' </summary>
    Public Class InformacionTBANDASDOMESTICOTUR
        Public Property Banda_DA As New InformacionTBANDASDOMESTICOTURBanda
        Public Property Banda_DB As New InformacionTBANDASDOMESTICOTURBanda
        Public Property Banda_DC As New InformacionTBANDASDOMESTICOTURBanda
        Public Property Banda_DD1 As New InformacionTBANDASDOMESTICOTURBanda
        Public Property Banda_DD2 As New InformacionTBANDASDOMESTICOTURBanda
        Public Property Banda_DE As New InformacionTBANDASDOMESTICOTURBanda
    End Class

    ''' <summary>
    ''' Same six bands as InformacionTBANDASDOMESTICOTUR, but they use a separate band class.
    ''' </summary>
    Public Class InformacionSTBANDASDOMESTICOSTUR
        Public Property Banda_DA As New InformacionSTBANDASDOMESTICOSTURBanda
        Public Property Banda_DB As New InformacionSTBANDASDOMESTICOSTURBanda
        Public Property Banda_DC As New InformacionSTBANDASDOMESTICOSTURBanda
        Public Property Banda_DD1 As New InformacionSTBANDASDOMESTICOSTURBanda
        Public Property Banda_DD2 As New InformacionSTBANDASDOMESTICOSTURBanda
        Public Property Banda_DE As New InformacionSTBANDASDOMESTICOSTURBanda
    End Class

    ''' <summary>
    ''' Seven industrial bands sharing one class of annual figures.
    ''' </summary>
    Public Class InformacionIndustrialABANDASINDUSTRIALANUAL
        Public Property Banda_IA As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property Banda_IB As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property Banda_IC As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property Banda_ID As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property Banda_IE As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property Banda_IF As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property Banda_IG As New InformacionIndustrialABANDASINDUSTRIALANUALBanda
    End Class

    ''' <summary>
    ''' Six domestic bands sharing one class of annual figures, with DD split into DD1 and DD2 as in
    ''' the other domestic blocks.
    ''' </summary>
    Public Class InformacionDomesticoABANDASDOMESTICOANUAL
        Public Property Banda_DA As New InformacionDomesticoABANDASDOMESTICOANUALBanda
        Public Property Banda_DB As New InformacionDomesticoABANDASDOMESTICOANUALBanda
        Public Property Banda_DC As New InformacionDomesticoABANDASDOMESTICOANUALBanda
        Public Property Banda_DD1 As New InformacionDomesticoABANDASDOMESTICOANUALBanda
        Public Property Banda_DD2 As New InformacionDomesticoABANDASDOMESTICOANUALBanda
        Public Property Banda_DE As New InformacionDomesticoABANDASDOMESTICOANUALBanda
    End Class

    ''' <summary>
    ''' Object typing means no conversion, rounding or range check happens in this class, so
    ''' whatever a builder stores is kept as given, including Nothing.
    ''' </summary>
    Public Class InformacionBANDASMLBanda
        Public Property NCLIENTES As Object
        Public Property ENERGIAML As Object
        Public Property POTENCIAF As Object
        Public Property FTARIFA_SIN_IMPUESTOS As Object
        Public Property FTARIFA_SIN_IVA As Object
        Public Property FENERGIA_ML_SIN_IMPUESTOS As Object
        Public Property FTARIFA_CON_IMPUESTOS As Object
        Public Property FENERGIA_ML_SIN_IVA As Object
        Public Property FENERGIA_ML_CON_IMPUESTOS As Object
        Public Property F_SIN_IMPUESTOS As Object
        Public Property F_CON_IMPUESTOS As Object
        Public Property F_ALQUILER As Object
        ''' <summary>
        ''' TENSIONMAX and TENSIONMIN have no underscore, unlike TENSION_MAX and TENSION_MIN in the
        ''' T and ST band classes. Element names follow the property names, so the spellings must
        ''' stay as they are.
        ''' </summary>
        Public Property TENSIONMAX As Object
        Public Property TENSIONMIN As Object
        Public Property P_TOTAL_SIN_IMPUESTOS As Object
        Public Property F_SIN_IVA As Object
        Public Property P_SIN_IVA As Object
        Public Property P_CON_IMPUESTOS As Object
    End Class

    ''' <summary>The sixth domestic band has the same figures as InformacionDBANDASMLBanda_DA.</summary>
    Public Class InformacionDBANDASMLBanda_DE
        Inherits InformacionDBANDASMLBanda_DA
    End Class

    ''' <summary>
    ''' Shared by all six bands of InformacionTBANDASDOMESTICOTUR. Energy is named ENERGIA_TARIFA
    ''' here, where the ML band class uses ENERGIAML.
    ''' </summary>
    Public Class InformacionTBANDASDOMESTICOTURBanda
        Public Property NCLIENTES As Object
        Public Property ENERGIA_TARIFA As Object
        Public Property POTENCIAF As Object
        Public Property FTARIFA_SIN_IMPUESTOS As Object
        Public Property FTARIFA_SIN_IVA As Object
        Public Property FTARIFA_CON_IMPUESTOS As Object
        Public Property FALQUILER_EQUIPOS_CON_IVA As Object
        Public Property FALQUILER_EQUIPOS_SIN_IMPUESTOS As Object
        Public Property TENSION_MAX As Object
        Public Property TENSION_MIN As Object
        Public Property TARIFA_SIN_IMPUESTOS As Object
        Public Property TARIFA_SIN_IVA As Object
        Public Property TARIFA_CON_IMPUESTOS As Object
    End Class

    ''' <summary>
    ''' Same fields in the same order as InformacionTBANDASDOMESTICOTURBanda, except that the third
    ''' is POTENCIAC instead of POTENCIAF.
    ''' </summary>
    Public Class InformacionSTBANDASDOMESTICOSTURBanda
        Public Property NCLIENTES As Object
        Public Property ENERGIA_TARIFA As Object
        Public Property POTENCIAC As Object
        Public Property FTARIFA_SIN_IMPUESTOS As Object
        Public Property FTARIFA_SIN_IVA As Object
        Public Property FTARIFA_CON_IMPUESTOS As Object
        Public Property FALQUILER_EQUIPOS_CON_IVA As Object
        Public Property FALQUILER_EQUIPOS_SIN_IMPUESTOS As Object
        Public Property TENSION_MAX As Object
        Public Property TENSION_MIN As Object
        Public Property TARIFA_SIN_IMPUESTOS As Object
        Public Property TARIFA_SIN_IVA As Object
        Public Property TARIFA_CON_IMPUESTOS As Object
    End Class

    ''' <summary>
    ''' Four of the six names match the domestic annual band. This class has
    ''' ENERGIA_TOTAL_SIN_IMPUESTOS and IMPUESTOS_NO_RECUPERABLES where the domestic class has
    ''' ENERGIA_TOTAL_CON_IMPUESTOS and IMPUESTOS_E_IVA.
    ''' </summary>
    Public Class InformacionIndustrialABANDASINDUSTRIALANUALBanda
        Public Property ENERGIA As Object
        Public Property ENERGIA_TOTAL_SIN_IMPUESTOS As Object
        Public Property ENERGIAYSUMINISTRO As Object
        Public Property TARIFA_ACCESO As Object
        Public Property ALQUILER_EQUIPOS As Object
        Public Property IMPUESTOS_NO_RECUPERABLES As Object
    End Class

    ''' <summary>
    ''' Its total is the figure with taxes (CON_IMPUESTOS), and its tax field is IMPUESTOS_E_IVA.
    ''' The other four names match the industrial annual band, so shared filling code can set those
    ''' four on either class.
    ''' </summary>
    Public Class InformacionDomesticoABANDASDOMESTICOANUALBanda
        Public Property ENERGIA As Object
        Public Property ENERGIA_TOTAL_CON_IMPUESTOS As Object
        Public Property ENERGIAYSUMINISTRO As Object
        Public Property TARIFA_ACCESO As Object
        Public Property ALQUILER_EQUIPOS As Object
        Public Property IMPUESTOS_E_IVA As Object
    End Class

End Namespace
