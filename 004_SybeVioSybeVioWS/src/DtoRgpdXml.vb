
''' <summary>
''' Wire contract for one document request. The Name and Namespace must match what the service
''' expects, or the serializer will neither recognise nor produce the element, so keep them as
''' they are. Members carry no explicit Order, so DataContractSerializer writes them in ordinal
''' name order: CteCuenta10 comes before CteCuenta2, and idPlantilla comes after every
''' capitalised name. The type keeps unknown incoming members through IExtensibleDataObject and
''' reports each setter change through INotifyPropertyChanged. DebuggerStepThrough makes the
''' debugger step over these accessors.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DtoRgpdXml", [Namespace]:="http://schemas.datacontract.org/2004/07/TCPublicacionesPublic.rgpd.DTO")>  _
Public Class DtoRgpdXml
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Marked NonSerialized so formatters that rely on the Serializable attribute skip this
    ''' field. DataContractSerializer reads and writes it through the ExtensionData property. It
    ''' holds incoming elements this class does not declare, so they can be sent back on a round
    ''' trip instead of being dropped.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets Serializable-based formatters read a stream that lacks this field
    ''' without failing; the field then keeps its default. Every field below carries the same
    ''' attribute for the same reason.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CPPoblacionDeudorField As String
    
    ''' <summary>
    ''' Placement on the wire follows an ordinal comparison of names. CPPoblacionDeudor and
    ''' CteActividad first differ at the second character: uppercase P (0x50) against lowercase t
    ''' (0x74). So CPPoblacionDeudor is written first and this member second. Declaration order
    ''' plays no part; it happens to match.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteActividadField As String
    
    ''' <summary>
    ''' The three CteAfiscal members are ordered Email, Nif, RazonSocial by the first letter after
    ''' their shared prefix. CteAlumnos follows them because f sorts before l. Each is a separate
    ''' optional string, and setting one leaves the others untouched.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteAfiscalEmailField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteAfiscalNifField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteAfiscalRazonSocialField As String
    
    ''' <summary>
    ''' CteAlumnos and CteNumAlumnos are two unrelated strings. Nothing in the class copies,
    ''' compares or derives one from the other. A caller that fills only one sends the other as a
    ''' nil element when this class serializes it.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteAlumnosField As String
    
    ''' <summary>
    ''' This String member and the Boolean CteVigencia are stored and sent separately. The class
    ''' keeps no rule linking their values, so any combination of the two reaches the wire as set.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCambioVigenciaContratoField As String
    
    ''' <summary>
    ''' Member type has no effect on ordering. After the shared text CteC, the letters c, e and i
    ''' compare in that order. So the Boolean CteCertCumplimiento is written between the strings
    ''' CteCccActividad and CteCifNif.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCccActividadField As String
    
    ''' <summary>
    ''' Boolean fields default to False. After deserialization there is no way to tell whether
    ''' False was sent or the element was missing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCertCumplimientoField As Boolean
    
    ''' <summary>
    ''' CteCifNif and CteDni are plain strings with no format or length check. Empty text, spaces or
    ''' any characters are stored and sent exactly as assigned.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCifNifField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCnaeField As String
    
    ''' <summary>
    ''' CteCodCampania precedes CteColaborador because d sorts before l at the sixth character.
    ''' CteCp comes next because p follows o. Every CteCuenta member then follows because u follows
    ''' p.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCodCampaniaField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteColaboradorField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCpField As String
    
    ''' <summary>
    ''' Twenty-four numbered fields, CteCuenta1 to CteCuenta24, start here. They are written as 1,
    ''' 10 to 19, 2, 20 to 24, then 3 to 9, because digits compare one character at a time. For
    ''' example, CteCuenta10 precedes CteCuenta2 since 1 (0x31) is below 2 (0x32).
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta1Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta10Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta11Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta12Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta13Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta14Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta15Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta16Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta17Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta18Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta19Field As String
    
    ''' <summary>
    ''' CteCuenta2 comes after CteCuenta19 because the first differing character is 2 against 1. By
    ''' the same rule, a member named CteCuenta25 would land between CteCuenta24 and CteCuenta3 on
    ''' the wire.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta2Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta20Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta21Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta22Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta23Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta24Field As String
    
    ''' <summary>
    ''' CteCuenta3 follows CteCuenta24 because 3 (0x33) is above 2 (0x32) at the first digit. The
    ''' lengths of the names do not matter here.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta3Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta4Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta5Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta6Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta7Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta8Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuenta9Field As String
    
    ''' <summary>
    ''' CteCuentaCotiz is written after CteCuenta9 because 9 (0x39) sorts below C (0x43). It shares
    ''' the CteCuenta prefix but is not one of the twenty-four numbered strings, and no code here
    ''' treats it as part of that run.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteCuentaCotizField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteDniField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteDomicilioField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteEmailField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteEspecificacionesField As String
    
    ''' <summary>
    ''' Wire order for the four amount members is CteEuros01, CteEuros01Servicio, CteEuros02,
    ''' CteEuros02Servicio. A name that is a prefix of another sorts first. After that, the digit 1
    ''' against 2 decides the order.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteEuros01Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteEuros01ServicioField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteEuros02Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteEuros02ServicioField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteFaxField As String
    
    ''' <summary>
    ''' The three date parts are written as Anio, Dia, Mes, which is alphabetical rather than
    ''' calendar order. A reader matching by element name is unaffected, but one reading by position
    ''' sees year, day, then month.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteFechaAnioField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteFechaDiaField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteFechaMesField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteGestorField As String
    
    ''' <summary>
    ''' CteLeido01 to CteLeido04 use a two-digit suffix, so their numeric order and ordinal order
    ''' agree, unlike the CteCuenta and S runs. A CteLeido10 would still sort after CteLeido04,
    ''' since 1 is above 0 at the first digit.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteLeido01Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteLeido02Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteLeido03Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteLeido04Field As Boolean
    
    ''' <summary>
    ''' CteLugarFirma is a free-text string with no check. It sorts after the CteLeido flags because
    ''' u follows e.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteLugarFirmaField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteNombreField As String
    
    ''' <summary>
    ''' The five CteNum members are written as Alumnos, Ordenadores, Sedes, Sociedades,
    ''' Trabajadores. Sedes precedes Sociedades because e sorts before o. All five are text, so a
    ''' value such as 12 with a trailing space is kept as sent.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteNumAlumnosField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteNumOrdenadoresField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteNumSedesField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteNumSociedadesField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteNumTrabajadoresField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlacaIconoField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlacaVideoVField As Boolean
    
    ''' <summary>
    ''' The five CtePlantilla strings are written as Contratacion1, Contratacion2, Inicial1,
    ''' Inicial2, Media. This class never fills one from another.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlantillaContratacion1Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlantillaContratacion2Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlantillaInicial1Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlantillaInicial2Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePlantillaMediaField As String
    
    ''' <summary>
    ''' CtePoblacion, CtePoblacionProvincia and CteProvincia are three separate strings.
    ''' CtePoblacionProvincia is not built from the other two anywhere in this class. It sorts
    ''' between them because the shorter name CtePoblacion is its prefix and o sorts before r.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePoblacionField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CtePoblacionProvinciaField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteProvinciaField As String
    
    ''' <summary>
    ''' CteRepresentante sorts before its longer variants because it is their prefix. They follow as
    ''' Conversia, ConversiaNif, T, TNif, because C (0x43) sorts below T (0x54).
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteRepresentanteField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteRepresentanteConversiaField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteRepresentanteConversiaNifField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteRepresentanteTField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteRepresentanteTNifField As String
    
    ''' <summary>
    ''' CteSegRespCivil comes before CteSgp because e sorts before g at the fifth character. Both
    ''' are Booleans that default to False.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteSegRespCivilField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteSgpField As Boolean
    
    ''' <summary>
    ''' CteTelefono precedes CteTelefonoMovil because it is a prefix of it. CteTipoAutonomo and
    ''' CteTipoEmpresa follow because e sorts before i after CteT.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteTelefonoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteTelefonoMovilField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteTipoAutonomoField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteTipoEmpresaField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CteVigenciaField As Boolean
    
    ''' <summary>
    ''' Every Cte member is written before every Curso member because t (0x74) sorts below u (0x75)
    ''' at the second character. Within the group, the order is CursoCodigo0001, CursoHoras2,
    ''' CursoTituloCurso2.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CursoCodigo0001Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CursoHoras2Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CursoTituloCurso2Field As String
    
    ''' <summary>
    ''' The members ending in Deudor are spread across the wire order rather than grouped.
    ''' CPPoblacionDeudor comes first, DireccionDeudor after the Curso members, NombreDeudor after
    ''' N71400, and ProvinciaPaisDeudor after PagoUnico. Only the leading characters decide
    ''' placement.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private DireccionDeudorField As String
    
    ''' <summary>
    ''' FechaLocalidad is unrelated to the three CteFecha strings. It is written after
    ''' DireccionDeudor because F follows D.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private FechaLocalidadField As String
    
    ''' <summary>
    ''' Array of contract entries sent as one data member. It stays Nothing when the element is
    ''' absent, so readers must handle Nothing as well as an empty array.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private LstContratosField() As DtoRgpdContrato
    
    ''' <summary>
    ''' The N members are written as N21, N41200, N41300, N51100 through N51900, N61100 to N61300,
    ''' then N71100 to N71400. Here the ordinal and numeric orders agree, because the digit after N
    ''' already differs or the remaining digits have equal length.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N21Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N41200Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N41300Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51100Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51200Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51300Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51400Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51500Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51600Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51700Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51800Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N51900Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N61100Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N61200Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N61300Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N71100Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N71200Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N71300Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private N71400Field As String
    
    ''' <summary>
    ''' NombreDeudor comes after every N member that has digits. At the second character, digit 7
    ''' (0x37) and all other digits sort below lowercase o (0x6F).
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NombreDeudorField As String
    
    ''' <summary>
    ''' PagoRecurrente precedes PagoUnico because R precedes U. ProvinciaPaisDeudor follows both
    ''' because a sorts before r at the second character.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PagoRecurrenteField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PagoUnicoField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ProvinciaPaisDeudorField As String
    
    ''' <summary>
    ''' RepresentanteNO and RepresentanteSI are separate from the CteRepresentante strings and are
    ''' written after ProvinciaPaisDeudor, since R follows P. Between the two, N sorts before S.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private RepresentanteNOField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private RepresentanteSIField As Boolean
    
    ''' <summary>
    ''' Twenty-three fields, S1 to S23, start here. They are written as S1, S10 to S19, S2, S20 to
    ''' S23, then S3 to S9. For example, S10 precedes S2 because 1 (0x31) is below 2 (0x32).
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S1Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S10Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S11Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S12Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S13Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S14Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S15Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S16Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S17Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S18Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S19Field As String
    
    ''' <summary>
    ''' S2 is written after S19 because the second character, 2 against 1, decides. The shorter
    ''' length of S2 does not matter.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S2Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S20Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S21Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S22Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S23Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S3Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S4Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S5Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S6Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S7Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S8Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private S9Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idPlantillaField As String
    
    ''' <summary>
    ''' Hidden from property grids and designers. Unlike the data members, setting it raises no
    ''' PropertyChanged.
    ''' </summary>
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            ' The getter returns the stored object itself. The serializer places elements it
            ' cannot bind to a declared member here on read, and writes them out again on the next
            ' write of this instance. An element that arrives out of ordinal order is not bound to
            ' its member and is kept here instead.
            Return Me.extensionDataField
        End Get
        Set
            ' Assigning Nothing discards any unknown elements kept from an earlier read, so the
            ' next serialization sends only the declared members.
            Me.extensionDataField = value
        End Set
    End Property
    
    ''' <summary>
    ''' DataMember has no Name here, so the element name on the wire is the property name.
    ''' Renaming this or any other data member changes the contract. IsRequired is left at
    ''' False, so a missing element leaves the field at its default: Nothing for strings and
    ''' arrays, False for Booleans.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CPPoblacionDeudor() As String
        Get
            ' Returns Nothing until the member is set or read from a message. An empty element
            ' comes back as an empty string, while a nil element gives Nothing. Callers comparing
            ' with empty text must also test for Nothing.
            Return Me.CPPoblacionDeudorField
        End Get
        Set
            ' String setters compare references, not text. Assigning a different string
            ' instance with the same characters still stores it and raises PropertyChanged.
            ' Reassigning the same instance, or Nothing when the field is already Nothing,
            ' raises nothing. The same rule applies to every String property below.
            If (Object.ReferenceEquals(Me.CPPoblacionDeudorField, value) <> true) Then
                Me.CPPoblacionDeudorField = value
                ' The event name is a literal that the compiler does not check against the
                ' property. If a handler throws, the exception leaves this setter after the field
                ' has already been stored, so the new value stays even though the caller sees the
                ' failure.
                Me.RaisePropertyChanged("CPPoblacionDeudor")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteActividad() As String
        Get
            Return Me.CteActividadField
        End Get
        Set
            ' Worked case: the field holds "abc" read from a message, and a caller assigns the
            ' literal "abc". These are different instances, so the value is stored again and the
            ' event is raised. Assigning that same literal a second time is a no-op, because VB
            ' interns string literals and ReferenceEquals is then True.
            If (Object.ReferenceEquals(Me.CteActividadField, value) <> true) Then
                Me.CteActividadField = value
                Me.RaisePropertyChanged("CteActividad")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteAfiscalEmail() As String
        Get
            Return Me.CteAfiscalEmailField
        End Get
        Set
            ' Worked case with empty text: the field is Nothing and String.Empty is assigned.
            ' ReferenceEquals is False, so it is stored and the event fires. Assigning
            ' String.Empty again compares the same shared instance, so nothing is raised.
            If (Object.ReferenceEquals(Me.CteAfiscalEmailField, value) <> true) Then
                Me.CteAfiscalEmailField = value
                Me.RaisePropertyChanged("CteAfiscalEmail")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteAfiscalNif() As String
        Get
            Return Me.CteAfiscalNifField
        End Get
        Set
            ' Assigning Nothing over a stored value fails the reference check, so the value is
            ' cleared and the event fires. On the next serialization the element is written as nil
            ' rather than left out.
            If (Object.ReferenceEquals(Me.CteAfiscalNifField, value) <> true) Then
                Me.CteAfiscalNifField = value
                Me.RaisePropertyChanged("CteAfiscalNif")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteAfiscalRazonSocial() As String
        Get
            Return Me.CteAfiscalRazonSocialField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteAfiscalRazonSocialField, value) <> true) Then
                Me.CteAfiscalRazonSocialField = value
                Me.RaisePropertyChanged("CteAfiscalRazonSocial")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteAlumnos() As String
        Get
            Return Me.CteAlumnosField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteAlumnosField, value) <> true) Then
                Me.CteAlumnosField = value
                Me.RaisePropertyChanged("CteAlumnos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCambioVigenciaContrato() As String
        Get
            Return Me.CteCambioVigenciaContratoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCambioVigenciaContratoField, value) <> true) Then
                Me.CteCambioVigenciaContratoField = value
                Me.RaisePropertyChanged("CteCambioVigenciaContrato")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCccActividad() As String
        Get
            Return Me.CteCccActividadField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCccActividadField, value) <> true) Then
                Me.CteCccActividadField = value
                Me.RaisePropertyChanged("CteCccActividad")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCertCumplimiento() As Boolean
        Get
            ' When read from XML, the element text goes through the standard boolean conversion.
            ' For example, "1" and "true" give True, "0" and "false" give False, while a
            ' capitalised True makes deserialization fail.
            Return Me.CteCertCumplimientoField
        End Get
        Set
            ' Boolean setters compare by value, so assigning the current value is a no-op and
            ' raises no PropertyChanged. The same applies to every Boolean property.
            If (Me.CteCertCumplimientoField.Equals(value) <> true) Then
                ' Worked case: the field is False and True is assigned, so Equals returns False,
                ' the value is stored and the event is raised once. Assigning True again leaves
                ' Equals True and does nothing.
                Me.CteCertCumplimientoField = value
                Me.RaisePropertyChanged("CteCertCumplimiento")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCifNif() As String
        Get
            Return Me.CteCifNifField
        End Get
        Set
            ' During deserialization this setter runs for each element present, on an instance
            ' that has no handlers attached, so those events reach no one. Handlers attached later
            ' are not told about the values already loaded.
            If (Object.ReferenceEquals(Me.CteCifNifField, value) <> true) Then
                Me.CteCifNifField = value
                Me.RaisePropertyChanged("CteCifNif")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCnae() As String
        Get
            Return Me.CteCnaeField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCnaeField, value) <> true) Then
                Me.CteCnaeField = value
                Me.RaisePropertyChanged("CteCnae")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCodCampania() As String
        Get
            Return Me.CteCodCampaniaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCodCampaniaField, value) <> true) Then
                Me.CteCodCampaniaField = value
                Me.RaisePropertyChanged("CteCodCampania")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteColaborador() As String
        Get
            Return Me.CteColaboradorField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteColaboradorField, value) <> true) Then
                Me.CteColaboradorField = value
                Me.RaisePropertyChanged("CteColaborador")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCp() As String
        Get
            Return Me.CteCpField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCpField, value) <> true) Then
                Me.CteCpField = value
                Me.RaisePropertyChanged("CteCp")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The CteCuentaN members are separate strings, not a collection. Each is serialized and
    ''' reported under its own name, and an unset one stays Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta1() As String
        Get
            Return Me.CteCuenta1Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta1Field, value) <> true) Then
                Me.CteCuenta1Field = value
                ' Handlers that filter by name should compare the whole string. A prefix test on
                ' CteCuenta1 would also match the events for CteCuenta10 through CteCuenta19.
                Me.RaisePropertyChanged("CteCuenta1")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' In the serialized output this member comes right after CteCuenta1 and before CteCuenta11
    ''' through CteCuenta19, then CteCuenta2. The order is ordinal by name, not numeric.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta10() As String
        Get
            Return Me.CteCuenta10Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta10Field, value) <> true) Then
                Me.CteCuenta10Field = value
                Me.RaisePropertyChanged("CteCuenta10")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta11() As String
        Get
            Return Me.CteCuenta11Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta11Field, value) <> true) Then
                Me.CteCuenta11Field = value
                Me.RaisePropertyChanged("CteCuenta11")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta12() As String
        Get
            Return Me.CteCuenta12Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta12Field, value) <> true) Then
                Me.CteCuenta12Field = value
                Me.RaisePropertyChanged("CteCuenta12")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta13() As String
        Get
            Return Me.CteCuenta13Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta13Field, value) <> true) Then
                Me.CteCuenta13Field = value
                Me.RaisePropertyChanged("CteCuenta13")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta14() As String
        Get
            Return Me.CteCuenta14Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta14Field, value) <> true) Then
                Me.CteCuenta14Field = value
                Me.RaisePropertyChanged("CteCuenta14")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta15() As String
        Get
            Return Me.CteCuenta15Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta15Field, value) <> true) Then
                Me.CteCuenta15Field = value
                Me.RaisePropertyChanged("CteCuenta15")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta16() As String
        Get
            Return Me.CteCuenta16Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta16Field, value) <> true) Then
                Me.CteCuenta16Field = value
                Me.RaisePropertyChanged("CteCuenta16")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta17() As String
        Get
            Return Me.CteCuenta17Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta17Field, value) <> true) Then
                Me.CteCuenta17Field = value
                Me.RaisePropertyChanged("CteCuenta17")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta18() As String
        Get
            Return Me.CteCuenta18Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta18Field, value) <> true) Then
                Me.CteCuenta18Field = value
                Me.RaisePropertyChanged("CteCuenta18")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta19() As String
        Get
            Return Me.CteCuenta19Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta19Field, value) <> true) Then
                Me.CteCuenta19Field = value
                Me.RaisePropertyChanged("CteCuenta19")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta2() As String
        Get
            Return Me.CteCuenta2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta2Field, value) <> true) Then
                Me.CteCuenta2Field = value
                Me.RaisePropertyChanged("CteCuenta2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta20() As String
        Get
            Return Me.CteCuenta20Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta20Field, value) <> true) Then
                Me.CteCuenta20Field = value
                Me.RaisePropertyChanged("CteCuenta20")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta21() As String
        Get
            Return Me.CteCuenta21Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta21Field, value) <> true) Then
                Me.CteCuenta21Field = value
                Me.RaisePropertyChanged("CteCuenta21")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta22() As String
        Get
            Return Me.CteCuenta22Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta22Field, value) <> true) Then
                Me.CteCuenta22Field = value
                Me.RaisePropertyChanged("CteCuenta22")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta23() As String
        Get
            Return Me.CteCuenta23Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta23Field, value) <> true) Then
                Me.CteCuenta23Field = value
                Me.RaisePropertyChanged("CteCuenta23")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta24() As String
        Get
            Return Me.CteCuenta24Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta24Field, value) <> true) Then
                Me.CteCuenta24Field = value
                Me.RaisePropertyChanged("CteCuenta24")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta3() As String
        Get
            Return Me.CteCuenta3Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta3Field, value) <> true) Then
                Me.CteCuenta3Field = value
                Me.RaisePropertyChanged("CteCuenta3")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta4() As String
        Get
            Return Me.CteCuenta4Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta4Field, value) <> true) Then
                Me.CteCuenta4Field = value
                Me.RaisePropertyChanged("CteCuenta4")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta5() As String
        Get
            Return Me.CteCuenta5Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta5Field, value) <> true) Then
                Me.CteCuenta5Field = value
                Me.RaisePropertyChanged("CteCuenta5")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta6() As String
        Get
            Return Me.CteCuenta6Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta6Field, value) <> true) Then
                Me.CteCuenta6Field = value
                Me.RaisePropertyChanged("CteCuenta6")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta7() As String
        Get
            Return Me.CteCuenta7Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta7Field, value) <> true) Then
                Me.CteCuenta7Field = value
                Me.RaisePropertyChanged("CteCuenta7")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta8() As String
        Get
            Return Me.CteCuenta8Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta8Field, value) <> true) Then
                Me.CteCuenta8Field = value
                Me.RaisePropertyChanged("CteCuenta8")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuenta9() As String
        Get
            Return Me.CteCuenta9Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuenta9Field, value) <> true) Then
                Me.CteCuenta9Field = value
                Me.RaisePropertyChanged("CteCuenta9")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteCuentaCotiz() As String
        Get
            Return Me.CteCuentaCotizField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteCuentaCotizField, value) <> true) Then
                Me.CteCuentaCotizField = value
                Me.RaisePropertyChanged("CteCuentaCotiz")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteDni() As String
        Get
            Return Me.CteDniField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteDniField, value) <> true) Then
                Me.CteDniField = value
                Me.RaisePropertyChanged("CteDni")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteDomicilio() As String
        Get
            Return Me.CteDomicilioField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteDomicilioField, value) <> true) Then
                Me.CteDomicilioField = value
                Me.RaisePropertyChanged("CteDomicilio")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteEmail() As String
        Get
            Return Me.CteEmailField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteEmailField, value) <> true) Then
                Me.CteEmailField = value
                Me.RaisePropertyChanged("CteEmail")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteEspecificaciones() As String
        Get
            Return Me.CteEspecificacionesField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteEspecificacionesField, value) <> true) Then
                Me.CteEspecificacionesField = value
                Me.RaisePropertyChanged("CteEspecificaciones")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Amounts are strings, so no numeric format or decimal separator is enforced here. The
    ''' text is passed through exactly as set.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteEuros01() As String
        Get
            ' Worked case: "1.234,50" and "1234.50" are both stored and sent unchanged, because no
            ' parsing or culture conversion happens here. Any conversion is left to whoever reads
            ' the value.
            Return Me.CteEuros01Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteEuros01Field, value) <> true) Then
                Me.CteEuros01Field = value
                Me.RaisePropertyChanged("CteEuros01")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteEuros01Servicio() As String
        Get
            Return Me.CteEuros01ServicioField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteEuros01ServicioField, value) <> true) Then
                Me.CteEuros01ServicioField = value
                Me.RaisePropertyChanged("CteEuros01Servicio")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteEuros02() As String
        Get
            Return Me.CteEuros02Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteEuros02Field, value) <> true) Then
                Me.CteEuros02Field = value
                Me.RaisePropertyChanged("CteEuros02")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteEuros02Servicio() As String
        Get
            Return Me.CteEuros02ServicioField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteEuros02ServicioField, value) <> true) Then
                Me.CteEuros02ServicioField = value
                Me.RaisePropertyChanged("CteEuros02Servicio")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteFax() As String
        Get
            Return Me.CteFaxField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteFaxField, value) <> true) Then
                Me.CteFaxField = value
                Me.RaisePropertyChanged("CteFax")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Year, day and month travel as three independent strings. Nothing here checks that they
    ''' are numeric or that together they form a valid date.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteFechaAnio() As String
        Get
            ' Worked case: a day of 31 and a month of 2 are accepted as they are, and so is a year
            ' given as text such as "two". No combined date is ever built or validated in this
            ' class.
            Return Me.CteFechaAnioField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteFechaAnioField, value) <> true) Then
                Me.CteFechaAnioField = value
                Me.RaisePropertyChanged("CteFechaAnio")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteFechaDia() As String
        Get
            Return Me.CteFechaDiaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteFechaDiaField, value) <> true) Then
                Me.CteFechaDiaField = value
                Me.RaisePropertyChanged("CteFechaDia")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteFechaMes() As String
        Get
            Return Me.CteFechaMesField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteFechaMesField, value) <> true) Then
                Me.CteFechaMesField = value
                Me.RaisePropertyChanged("CteFechaMes")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteGestor() As String
        Get
            Return Me.CteGestorField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteGestorField, value) <> true) Then
                Me.CteGestorField = value
                Me.RaisePropertyChanged("CteGestor")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteLeido01() As Boolean
        Get
            Return Me.CteLeido01Field
        End Get
        Set
            ' Each Leido flag raises its own event with its own name. Setting all four to True
            ' from False raises four separate events, in the order the setters are called.
            If (Me.CteLeido01Field.Equals(value) <> true) Then
                Me.CteLeido01Field = value
                Me.RaisePropertyChanged("CteLeido01")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteLeido02() As Boolean
        Get
            Return Me.CteLeido02Field
        End Get
        Set
            If (Me.CteLeido02Field.Equals(value) <> true) Then
                Me.CteLeido02Field = value
                Me.RaisePropertyChanged("CteLeido02")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteLeido03() As Boolean
        Get
            Return Me.CteLeido03Field
        End Get
        Set
            If (Me.CteLeido03Field.Equals(value) <> true) Then
                Me.CteLeido03Field = value
                Me.RaisePropertyChanged("CteLeido03")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteLeido04() As Boolean
        Get
            Return Me.CteLeido04Field
        End Get
        Set
            If (Me.CteLeido04Field.Equals(value) <> true) Then
                Me.CteLeido04Field = value
                Me.RaisePropertyChanged("CteLeido04")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteLugarFirma() As String
        Get
            Return Me.CteLugarFirmaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteLugarFirmaField, value) <> true) Then
                Me.CteLugarFirmaField = value
                Me.RaisePropertyChanged("CteLugarFirma")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteNombre() As String
        Get
            Return Me.CteNombreField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteNombreField, value) <> true) Then
                Me.CteNombreField = value
                Me.RaisePropertyChanged("CteNombre")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Counts are carried as text, and the class does no parsing or range check. Any string,
    ''' including empty or non-numeric text, is stored and sent as it is.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteNumAlumnos() As String
        Get
            ' Returns the stored text unchanged. "", "0" and Nothing are three distinct results,
            ' and only Nothing is written as a nil element.
            Return Me.CteNumAlumnosField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteNumAlumnosField, value) <> true) Then
                Me.CteNumAlumnosField = value
                Me.RaisePropertyChanged("CteNumAlumnos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteNumOrdenadores() As String
        Get
            Return Me.CteNumOrdenadoresField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteNumOrdenadoresField, value) <> true) Then
                Me.CteNumOrdenadoresField = value
                Me.RaisePropertyChanged("CteNumOrdenadores")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteNumSedes() As String
        Get
            Return Me.CteNumSedesField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteNumSedesField, value) <> true) Then
                Me.CteNumSedesField = value
                Me.RaisePropertyChanged("CteNumSedes")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteNumSociedades() As String
        Get
            Return Me.CteNumSociedadesField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteNumSociedadesField, value) <> true) Then
                Me.CteNumSociedadesField = value
                Me.RaisePropertyChanged("CteNumSociedades")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteNumTrabajadores() As String
        Get
            Return Me.CteNumTrabajadoresField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteNumTrabajadoresField, value) <> true) Then
                Me.CteNumTrabajadoresField = value
                Me.RaisePropertyChanged("CteNumTrabajadores")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlacaIcono() As Boolean
        Get
            Return Me.CtePlacaIconoField
        End Get
        Set
            If (Me.CtePlacaIconoField.Equals(value) <> true) Then
                Me.CtePlacaIconoField = value
                Me.RaisePropertyChanged("CtePlacaIcono")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlacaVideoV() As Boolean
        Get
            Return Me.CtePlacaVideoVField
        End Get
        Set
            If (Me.CtePlacaVideoVField.Equals(value) <> true) Then
                Me.CtePlacaVideoVField = value
                Me.RaisePropertyChanged("CtePlacaVideoV")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlantillaContratacion1() As String
        Get
            Return Me.CtePlantillaContratacion1Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePlantillaContratacion1Field, value) <> true) Then
                Me.CtePlantillaContratacion1Field = value
                Me.RaisePropertyChanged("CtePlantillaContratacion1")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlantillaContratacion2() As String
        Get
            Return Me.CtePlantillaContratacion2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePlantillaContratacion2Field, value) <> true) Then
                Me.CtePlantillaContratacion2Field = value
                Me.RaisePropertyChanged("CtePlantillaContratacion2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlantillaInicial1() As String
        Get
            Return Me.CtePlantillaInicial1Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePlantillaInicial1Field, value) <> true) Then
                Me.CtePlantillaInicial1Field = value
                Me.RaisePropertyChanged("CtePlantillaInicial1")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlantillaInicial2() As String
        Get
            Return Me.CtePlantillaInicial2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePlantillaInicial2Field, value) <> true) Then
                Me.CtePlantillaInicial2Field = value
                Me.RaisePropertyChanged("CtePlantillaInicial2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePlantillaMedia() As String
        Get
            Return Me.CtePlantillaMediaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePlantillaMediaField, value) <> true) Then
                Me.CtePlantillaMediaField = value
                Me.RaisePropertyChanged("CtePlantillaMedia")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePoblacion() As String
        Get
            Return Me.CtePoblacionField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePoblacionField, value) <> true) Then
                Me.CtePoblacionField = value
                Me.RaisePropertyChanged("CtePoblacion")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CtePoblacionProvincia() As String
        Get
            Return Me.CtePoblacionProvinciaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CtePoblacionProvinciaField, value) <> true) Then
                Me.CtePoblacionProvinciaField = value
                Me.RaisePropertyChanged("CtePoblacionProvincia")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteProvincia() As String
        Get
            Return Me.CteProvinciaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteProvinciaField, value) <> true) Then
                Me.CteProvinciaField = value
                Me.RaisePropertyChanged("CteProvincia")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteRepresentante() As String
        Get
            Return Me.CteRepresentanteField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteRepresentanteField, value) <> true) Then
                Me.CteRepresentanteField = value
                Me.RaisePropertyChanged("CteRepresentante")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteRepresentanteConversia() As String
        Get
            Return Me.CteRepresentanteConversiaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteRepresentanteConversiaField, value) <> true) Then
                Me.CteRepresentanteConversiaField = value
                Me.RaisePropertyChanged("CteRepresentanteConversia")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteRepresentanteConversiaNif() As String
        Get
            Return Me.CteRepresentanteConversiaNifField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteRepresentanteConversiaNifField, value) <> true) Then
                Me.CteRepresentanteConversiaNifField = value
                Me.RaisePropertyChanged("CteRepresentanteConversiaNif")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteRepresentanteT() As String
        Get
            Return Me.CteRepresentanteTField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteRepresentanteTField, value) <> true) Then
                Me.CteRepresentanteTField = value
                Me.RaisePropertyChanged("CteRepresentanteT")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteRepresentanteTNif() As String
        Get
            Return Me.CteRepresentanteTNifField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteRepresentanteTNifField, value) <> true) Then
                Me.CteRepresentanteTNifField = value
                Me.RaisePropertyChanged("CteRepresentanteTNif")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteSegRespCivil() As Boolean
        Get
            Return Me.CteSegRespCivilField
        End Get
        Set
            If (Me.CteSegRespCivilField.Equals(value) <> true) Then
                Me.CteSegRespCivilField = value
                Me.RaisePropertyChanged("CteSegRespCivil")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteSgp() As Boolean
        Get
            Return Me.CteSgpField
        End Get
        Set
            If (Me.CteSgpField.Equals(value) <> true) Then
                Me.CteSgpField = value
                Me.RaisePropertyChanged("CteSgp")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteTelefono() As String
        Get
            Return Me.CteTelefonoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteTelefonoField, value) <> true) Then
                Me.CteTelefonoField = value
                Me.RaisePropertyChanged("CteTelefono")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteTelefonoMovil() As String
        Get
            Return Me.CteTelefonoMovilField
        End Get
        Set
            If (Object.ReferenceEquals(Me.CteTelefonoMovilField, value) <> true) Then
                Me.CteTelefonoMovilField = value
                Me.RaisePropertyChanged("CteTelefonoMovil")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' CteTipoAutonomo and CteTipoEmpresa are separate flags with no check that exactly one is
    ''' set.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteTipoAutonomo() As Boolean
        Get
            ' Worked case: setting both CteTipoAutonomo and CteTipoEmpresa to True raises two
            ' events and serializes two elements with the value true. Neither setter touches the
            ' other field.
            Return Me.CteTipoAutonomoField
        End Get
        Set
            If (Me.CteTipoAutonomoField.Equals(value) <> true) Then
                Me.CteTipoAutonomoField = value
                Me.RaisePropertyChanged("CteTipoAutonomo")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteTipoEmpresa() As Boolean
        Get
            Return Me.CteTipoEmpresaField
        End Get
        Set
            If (Me.CteTipoEmpresaField.Equals(value) <> true) Then
                Me.CteTipoEmpresaField = value
                Me.RaisePropertyChanged("CteTipoEmpresa")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CteVigencia() As Boolean
        Get
            Return Me.CteVigenciaField
        End Get
        Set
            If (Me.CteVigenciaField.Equals(value) <> true) Then
                Me.CteVigenciaField = value
                Me.RaisePropertyChanged("CteVigencia")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CursoCodigo0001() As String
        Get
            Return Me.CursoCodigo0001Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CursoCodigo0001Field, value) <> true) Then
                Me.CursoCodigo0001Field = value
                Me.RaisePropertyChanged("CursoCodigo0001")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CursoHoras2() As String
        Get
            Return Me.CursoHoras2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CursoHoras2Field, value) <> true) Then
                Me.CursoHoras2Field = value
                Me.RaisePropertyChanged("CursoHoras2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CursoTituloCurso2() As String
        Get
            Return Me.CursoTituloCurso2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.CursoTituloCurso2Field, value) <> true) Then
                Me.CursoTituloCurso2Field = value
                Me.RaisePropertyChanged("CursoTituloCurso2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property DireccionDeudor() As String
        Get
            Return Me.DireccionDeudorField
        End Get
        Set
            If (Object.ReferenceEquals(Me.DireccionDeudorField, value) <> true) Then
                Me.DireccionDeudorField = value
                Me.RaisePropertyChanged("DireccionDeudor")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property FechaLocalidad() As String
        Get
            Return Me.FechaLocalidadField
        End Get
        Set
            If (Object.ReferenceEquals(Me.FechaLocalidadField, value) <> true) Then
                Me.FechaLocalidadField = value
                Me.RaisePropertyChanged("FechaLocalidad")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property LstContratos() As DtoRgpdContrato()
        Get
            ' A Nothing array is written as a nil element. A zero-length array is written as an
            ' empty element and reads back as a zero-length array, so the two states survive a
            ' round trip as different values.
            Return Me.LstContratosField
        End Get
        Set
            ' The reference check covers only the array itself. Replacing or editing elements
            ' inside the current array raises no PropertyChanged, so listeners only hear about
            ' a new array or Nothing. The getter returns the stored array, not a copy, so
            ' callers can change its contents without notice.
            If (Object.ReferenceEquals(Me.LstContratosField, value) <> true) Then
                ' To make listeners hear about an edit, the caller must assign a different array.
                ' ReDim Preserve, or copying into a new array, yields a new reference and
                ' therefore one event.
                Me.LstContratosField = value
                ' The event is raised once per array swap, whatever the number of elements in the
                ' old or new array, and it carries no detail about which entries differ.
                Me.RaisePropertyChanged("LstContratos")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Each N and S member is an independent optional string. An unset one stays Nothing after
    ''' deserialization when its element is absent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N21() As String
        Get
            Return Me.N21Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N21Field, value) <> true) Then
                Me.N21Field = value
                ' Like every setter here, this passes a fixed literal. No setter ever raises with
                ' Nothing or an empty name, so listeners always receive a single, specific member
                ' name.
                Me.RaisePropertyChanged("N21")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N41200() As String
        Get
            Return Me.N41200Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N41200Field, value) <> true) Then
                Me.N41200Field = value
                Me.RaisePropertyChanged("N41200")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N41300() As String
        Get
            Return Me.N41300Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N41300Field, value) <> true) Then
                Me.N41300Field = value
                Me.RaisePropertyChanged("N41300")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51100() As String
        Get
            Return Me.N51100Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51100Field, value) <> true) Then
                Me.N51100Field = value
                Me.RaisePropertyChanged("N51100")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51200() As String
        Get
            Return Me.N51200Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51200Field, value) <> true) Then
                Me.N51200Field = value
                Me.RaisePropertyChanged("N51200")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51300() As String
        Get
            Return Me.N51300Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51300Field, value) <> true) Then
                Me.N51300Field = value
                Me.RaisePropertyChanged("N51300")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51400() As String
        Get
            Return Me.N51400Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51400Field, value) <> true) Then
                Me.N51400Field = value
                Me.RaisePropertyChanged("N51400")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51500() As String
        Get
            Return Me.N51500Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51500Field, value) <> true) Then
                Me.N51500Field = value
                Me.RaisePropertyChanged("N51500")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51600() As String
        Get
            Return Me.N51600Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51600Field, value) <> true) Then
                Me.N51600Field = value
                Me.RaisePropertyChanged("N51600")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51700() As String
        Get
            Return Me.N51700Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51700Field, value) <> true) Then
                Me.N51700Field = value
                Me.RaisePropertyChanged("N51700")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51800() As String
        Get
            Return Me.N51800Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51800Field, value) <> true) Then
                Me.N51800Field = value
                Me.RaisePropertyChanged("N51800")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N51900() As String
        Get
            Return Me.N51900Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N51900Field, value) <> true) Then
                Me.N51900Field = value
                Me.RaisePropertyChanged("N51900")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N61100() As String
        Get
            Return Me.N61100Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N61100Field, value) <> true) Then
                Me.N61100Field = value
                Me.RaisePropertyChanged("N61100")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N61200() As String
        Get
            Return Me.N61200Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N61200Field, value) <> true) Then
                Me.N61200Field = value
                Me.RaisePropertyChanged("N61200")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N61300() As String
        Get
            Return Me.N61300Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N61300Field, value) <> true) Then
                Me.N61300Field = value
                Me.RaisePropertyChanged("N61300")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N71100() As String
        Get
            Return Me.N71100Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N71100Field, value) <> true) Then
                Me.N71100Field = value
                Me.RaisePropertyChanged("N71100")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N71200() As String
        Get
            Return Me.N71200Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N71200Field, value) <> true) Then
                Me.N71200Field = value
                Me.RaisePropertyChanged("N71200")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N71300() As String
        Get
            Return Me.N71300Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N71300Field, value) <> true) Then
                Me.N71300Field = value
                Me.RaisePropertyChanged("N71300")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property N71400() As String
        Get
            Return Me.N71400Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.N71400Field, value) <> true) Then
                Me.N71400Field = value
                Me.RaisePropertyChanged("N71400")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property NombreDeudor() As String
        Get
            Return Me.NombreDeudorField
        End Get
        Set
            If (Object.ReferenceEquals(Me.NombreDeudorField, value) <> true) Then
                Me.NombreDeudorField = value
                ' NombreDeudor is a plain string stored as given. It shares no validation or
                ' derived value with DireccionDeudor, ProvinciaPaisDeudor or CPPoblacionDeudor.
                Me.RaisePropertyChanged("NombreDeudor")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Nothing here keeps PagoRecurrente and PagoUnico exclusive. Both can be True or both
    ''' False, and the class accepts either state unchanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PagoRecurrente() As Boolean
        Get
            ' Worked case: switching from PagoUnico to PagoRecurrente takes two assignments, and
            ' each raises its own event. Between them both flags may read True, or both False,
            ' depending on the order of the calls.
            Return Me.PagoRecurrenteField
        End Get
        Set
            If (Me.PagoRecurrenteField.Equals(value) <> true) Then
                Me.PagoRecurrenteField = value
                Me.RaisePropertyChanged("PagoRecurrente")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PagoUnico() As Boolean
        Get
            Return Me.PagoUnicoField
        End Get
        Set
            If (Me.PagoUnicoField.Equals(value) <> true) Then
                Me.PagoUnicoField = value
                Me.RaisePropertyChanged("PagoUnico")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ProvinciaPaisDeudor() As String
        Get
            Return Me.ProvinciaPaisDeudorField
        End Get
        Set
            If (Object.ReferenceEquals(Me.ProvinciaPaisDeudorField, value) <> true) Then
                Me.ProvinciaPaisDeudorField = value
                Me.RaisePropertyChanged("ProvinciaPaisDeudor")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' RepresentanteNO and RepresentanteSI are independent Booleans. This class does not stop
    ''' both being set or both being cleared.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property RepresentanteNO() As Boolean
        Get
            Return Me.RepresentanteNOField
        End Get
        Set
            If (Me.RepresentanteNOField.Equals(value) <> true) Then
                Me.RepresentanteNOField = value
                Me.RaisePropertyChanged("RepresentanteNO")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property RepresentanteSI() As Boolean
        Get
            Return Me.RepresentanteSIField
        End Get
        Set
            If (Me.RepresentanteSIField.Equals(value) <> true) Then
                Me.RepresentanteSIField = value
                Me.RaisePropertyChanged("RepresentanteSI")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S1() As String
        Get
            Return Me.S1Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S1Field, value) <> true) Then
                Me.S1Field = value
                ' Names S1 and S10 differ only by a trailing digit. A handler that checks
                ' e.PropertyName must use exact equality to tell their events apart.
                Me.RaisePropertyChanged("S1")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S10() As String
        Get
            Return Me.S10Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S10Field, value) <> true) Then
                Me.S10Field = value
                Me.RaisePropertyChanged("S10")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S11() As String
        Get
            Return Me.S11Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S11Field, value) <> true) Then
                Me.S11Field = value
                Me.RaisePropertyChanged("S11")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S12() As String
        Get
            Return Me.S12Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S12Field, value) <> true) Then
                Me.S12Field = value
                Me.RaisePropertyChanged("S12")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S13() As String
        Get
            Return Me.S13Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S13Field, value) <> true) Then
                Me.S13Field = value
                Me.RaisePropertyChanged("S13")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S14() As String
        Get
            Return Me.S14Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S14Field, value) <> true) Then
                Me.S14Field = value
                Me.RaisePropertyChanged("S14")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S15() As String
        Get
            Return Me.S15Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S15Field, value) <> true) Then
                Me.S15Field = value
                Me.RaisePropertyChanged("S15")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S16() As String
        Get
            Return Me.S16Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S16Field, value) <> true) Then
                Me.S16Field = value
                Me.RaisePropertyChanged("S16")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S17() As String
        Get
            Return Me.S17Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S17Field, value) <> true) Then
                Me.S17Field = value
                Me.RaisePropertyChanged("S17")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S18() As String
        Get
            Return Me.S18Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S18Field, value) <> true) Then
                Me.S18Field = value
                Me.RaisePropertyChanged("S18")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S19() As String
        Get
            Return Me.S19Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S19Field, value) <> true) Then
                Me.S19Field = value
                Me.RaisePropertyChanged("S19")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S2() As String
        Get
            Return Me.S2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S2Field, value) <> true) Then
                Me.S2Field = value
                ' The event for S2 carries the text "S2" exactly, so a listener keyed on "S02" or
                ' a lowercase form would never match.
                Me.RaisePropertyChanged("S2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S20() As String
        Get
            Return Me.S20Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S20Field, value) <> true) Then
                Me.S20Field = value
                Me.RaisePropertyChanged("S20")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S21() As String
        Get
            Return Me.S21Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S21Field, value) <> true) Then
                Me.S21Field = value
                Me.RaisePropertyChanged("S21")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S22() As String
        Get
            Return Me.S22Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S22Field, value) <> true) Then
                Me.S22Field = value
                Me.RaisePropertyChanged("S22")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S23() As String
        Get
            Return Me.S23Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S23Field, value) <> true) Then
                Me.S23Field = value
                Me.RaisePropertyChanged("S23")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S3() As String
        Get
            Return Me.S3Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S3Field, value) <> true) Then
                Me.S3Field = value
                Me.RaisePropertyChanged("S3")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S4() As String
        Get
            Return Me.S4Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S4Field, value) <> true) Then
                Me.S4Field = value
                Me.RaisePropertyChanged("S4")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S5() As String
        Get
            Return Me.S5Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S5Field, value) <> true) Then
                Me.S5Field = value
                Me.RaisePropertyChanged("S5")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S6() As String
        Get
            Return Me.S6Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S6Field, value) <> true) Then
                Me.S6Field = value
                Me.RaisePropertyChanged("S6")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S7() As String
        Get
            Return Me.S7Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S7Field, value) <> true) Then
                Me.S7Field = value
                Me.RaisePropertyChanged("S7")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S8() As String
        Get
            Return Me.S8Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S8Field, value) <> true) Then
                Me.S8Field = value
                Me.RaisePropertyChanged("S8")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property S9() As String
        Get
            Return Me.S9Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.S9Field, value) <> true) Then
                Me.S9Field = value
                Me.RaisePropertyChanged("S9")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Its lowercase first letter sorts after every capitalised member, so it is the last
    ''' element in the serialized output.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idPlantilla() As String
        Get
            ' Returns Nothing when the element was absent or nil. Because this is the last member
            ' written, a truncated message that still holds the earlier members may leave only
            ' this one unset.
            Return Me.idPlantillaField
        End Get
        Set
            If (Object.ReferenceEquals(Me.idPlantillaField, value) <> true) Then
                ' The stored value is the instance passed in, and listeners are notified only
                ' after it is in place, so reading idPlantilla inside a handler returns the new
                ' text.
                Me.idPlantillaField = value
                Me.RaisePropertyChanged("idPlantilla")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Raised once per actual change from a data-member setter. It is not raised for
    ''' ExtensionData or for changes inside LstContratos.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Called by every data-member setter, after the backing field is stored, so a handler that
    ''' reads the property sees the new value. The name passed must match the property name
    ''' exactly, or bound listeners will not refresh the right member.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' In VB, RaiseEvent with no subscribed handlers does nothing, so no null check is
        ' needed before raising.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
