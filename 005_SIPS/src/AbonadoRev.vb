''' <summary>
''' Holds one supply-point record as public auto-properties: mostly raw strings (dates and codes
''' included), nullable doubles for the six contracted powers, Boolean difference flags and holder
''' details. Two reflection helpers expose the record generically. GetProperties returns the
''' property metadata. GetPropertiesValues reads each value in that same order, so a caller can pair
''' a name with its value by index without knowing the fields.
''' </summary>
Public Class AbonadoRev

#Region "Properties"

    Public Property CUPS As String
    Public Property codigoEmpresaDistribuidora As String
    Public Property nombreEmpresaDistribuidora As String
    Public Property codigoPostalPS As String
    Public Property municipioPS As String
    Public Property codigoProvinciaPS As String
    Public Property fechaAltaSuministro As String
    Public Property codigoTarifaATREnVigor As String
    Public Property codigoTensionV As String
    Public Property potenciaMaximaBIEW As String
    Public Property potenciaMaximaAPMW As String
    Public Property codigoClasificacionPS As String
    Public Property codigoDisponibilidadICP As String
    Public Property tipoPerfilConsumo As String
    Public Property valorDerechosExtensionW As String
    Public Property valorDerechosAccesoW As String
    Public Property codigoPropiedadEquipoMedida As String
    Public Property codigoPropiedadICP As String
    ''' <summary>
    ''' The six periods are Double? so a period with no value stays Nothing, which is distinct from
    ''' an explicit 0.
    ''' </summary>
    Public Property potenciasContratadasEnWP1 As Double?
    Public Property potenciasContratadasEnWP2 As Double?
    Public Property potenciasContratadasEnWP3 As Double?
    Public Property potenciasContratadasEnWP4 As Double?
    Public Property potenciasContratadasEnWP5 As Double?
    Public Property potenciasContratadasEnWP6 As Double?
    Public Property fechaUltimoMovimientoContrato As String
    Public Property fechaUltimoCambioComercializador As String
    Public Property fechaLimiteDerechosReconocidos As String
    Public Property fechaUltimaLectura As String
    Public Property informacionImpagos As String
    Public Property importeDepositoGarantiaEuros As String
    Public Property tipoIdTitular As String
    Public Property esViviendaHabitual As String
    Public Property codigoComercializadora As String
    Public Property codigoTelegestion As String
    Public Property codigoFasesEquipoMedida As String
    Public Property codigoAutoconsumo As String
    Public Property codigoTipoContrato As String
    Public Property codigoPeriodicidadFacturacion As String
    Public Property codigoBIE As String
    Public Property fechaEmisionBIE As String
    Public Property fechaCaducidadBIE As String
    Public Property codigoAPM As String
    Public Property fechaEmisionAPM As String
    Public Property fechaCaducidadAPM As String
    Public Property relacionTransformacionIntensidad As String
    Public Property cnae As String
    Public Property codigoModoControlPotencia As String
    Public Property potenciaCGPW As String
    Public Property codigoDHEquipoDeMedida As String
    Public Property codigoAccesibilidadContador As String
    Public Property codigoPSContratable As String
    Public Property motivoEstadoNoContratable As String
    Public Property codigoTensionMedida As String

    Public Property codigoClaseExpediente As String
    Public Property codigoMotivoExpediente As String
    Public Property codigoTipoSuministro As String
    Public Property Origen As String

    ''' <summary>
    ''' No member of this class assigns these flags, so each stays False until a caller sets it.
    ''' </summary>
    Public Property distintoNombre As Boolean
    Public Property distintoDistri As Boolean
    Public Property distintoCiudad As Boolean
    Public Property distintoProvincia As Boolean
    Public Property distintoTarifa As Boolean
    Public Property distintoP1 As Boolean
    Public Property distintoP2 As Boolean
    Public Property distintoP3 As Boolean
    Public Property distintoP4 As Boolean
    Public Property distintoP5 As Boolean
    Public Property distintoP6 As Boolean

    Public Property nombreTitular As String
    Public Property direccionTitular As String
    Public Property ciudadTitular As String
    Public Property provinciaTitular As String
    Public Property nifTitular As String
    Public Property direccionSuministro As String

#End Region

#Region "Métodos Auxiliares"
    ''' <summary>
    ''' Public plus Instance and Static picks up every public property here. FlattenHierarchy would
    ''' also add public static properties inherited from a base type. The array's order is whatever
    ''' reflection returns, and GetPropertiesValues relies on that same order.
    ''' </summary>
    Public Function GetProperties() As Reflection.PropertyInfo()
        Dim typ As Type = Me.GetType
        Return typ.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.FlattenHierarchy)
    End Function

    Public Function GetPropertiesValues() As Object()
        Dim PI() As Reflection.PropertyInfo = Me.GetProperties
        ' The array is sized from PI.Length - 1 because VB array bounds are upper indexes, so it
        ' holds exactly one slot per property. With no properties found, it becomes an empty
        ' array.
        Dim OBJ(PI.Length - 1) As Object
        For i As Integer = 0 To PI.GetUpperBound(0)
            ' Each value is read by looking the property up again by name, then passing Nothing
            ' because none of these properties take index arguments. A Double? with no value
            ' arrives here as Nothing. With a value, it arrives boxed as a Double.
            OBJ(i) = Me.GetType.GetProperty(PI(i).Name).GetValue(Me, Nothing)
        Next
        ' OBJ(i) belongs to PI(i) from this call's own GetProperties result.
        Return OBJ
    End Function

#End Region

End Class
