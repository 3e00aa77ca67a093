Imports Hypertable, Hypertable.Lib
Imports System.Threading, System.Globalization, System.IO, System.Text.RegularExpressions


Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    Partial Public Class Abonado

        ''' <summary>
        ''' Codes and dates are all kept as plain strings, so setting them does no parsing or format
        ''' check.
        ''' </summary>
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
        Public Property codigoDHEquipoDeMedida As String 'para saber el sistema de discriminacion horaria que tiene para cambiarselo y mandaselo en las lecturas
        Public Property codigoAccesibilidadContador As String
        Public Property codigoPSContratable As String
        Public Property motivoEstadoNoContratable As String
        Public Property codigoTensionMedida As String
        Public Property codigoClaseExpediente As String
        Public Property codigoMotivoExpediente As String
        Public Property codigoTipoSuministro As String
        ''' <summary>
        ''' Nullable so that a period with no consumption stays Nothing instead of reading as zero.
        ''' </summary>
        Public Property consumoP1 As Double?
        Public Property consumoP2 As Double?
        Public Property consumoP3 As Double?
        Public Property consumoP4 As Double?
        Public Property consumoP5 As Double?
        Public Property consumoP6 As Double?
        Public Property Origen As String 'y Por lo que no se ,si es un abonado del CSV o de la BBDD
        Public Property nombreTitular As String
        Public Property direccionTitular As String
        Public Property ciudadTitular As String
        Public Property provinciaTitular As String
        Public Property nifTitular As String
        Public Property direccionSuministro As String

        ''' <summary>
        ''' The lookup uses Me.GetType(), so a subclass instance also reports its own extra public
        ''' properties. Because Abonado is Partial, properties declared in its other parts are
        ''' included too. Reflection returns properties in no guaranteed order, so values should
        ''' only be paired with the array from the same call.
        ''' </summary>
        Public Function GetProperties() As System.Reflection.PropertyInfo()
            Dim myType As Type = Me.GetType()
            Return myType.GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.FlattenHierarchy)
        End Function

        Public Function GetPropertiesValues() As Object()
            Dim prI As System.Reflection.PropertyInfo() = GetProperties()
            ' The array is sized from the property count. With zero properties the upper bound is
            ' -1, the array is empty and the loop runs no times.
            Dim valores(prI.Length - 1) As Object
            For i As Integer = 0 To prI.GetUpperBound(0)
                ' Each value is fetched by name from the runtime type. A Double? with no value
                ' boxes to Nothing, so empty periods come out as Nothing here.
                valores(i) = Me.GetType().GetProperty(prI(i).Name).GetValue(Me, Nothing)
            Next

            Return valores
        End Function

    End Class

    ''' <summary>
    ''' The list starts as Nothing until a caller assigns one, so it must be set before anything is
    ''' added.
    ''' </summary>
    Public Class TodoConsumos
        Public Property consumos As List(Of Consumos)
    End Class

    ''' <summary>
    ''' Since lecturas is the only property, GetPropertiesValues returns a one-element array holding
    ''' the list reference itself, not the readings inside it.
    ''' </summary>
    Public Class Consumos
        Public Property lecturas As List(Of Lectura)

        Public Function GetProperties() As System.Reflection.PropertyInfo()
            Dim myType As Type = Me.GetType()
            Return myType.GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.FlattenHierarchy)
        End Function

        ''' <summary>
        ''' valores(i) always belongs to prI(i), because both come from the one GetProperties call.
        ''' </summary>
        Public Function GetPropertiesValues() As Object()
            Dim prI As System.Reflection.PropertyInfo() = GetProperties()
            Dim valores(prI.Length - 1) As Object
            For i As Integer = 0 To prI.GetUpperBound(0)
                valores(i) = Me.GetType().GetProperty(prI(i).Name).GetValue(Me, Nothing)
            Next

            Return valores
        End Function
    End Class

    ''' <summary>
    ''' One reading row. Its GetPropertiesValues yields 24 values: four strings (CUPS, both dates
    ''' and the tariff code), six Double? each for activa, reactiva and potencia, then two string
    ''' codes. They come in whatever order reflection lists them.
    ''' </summary>
    Public Class Lectura
        Public Property CUPS As String
        Public Property fechaInicio As String
        Public Property fechaFin As String
        Public Property codigoTarifaATR As String
        Public Property activa1 As Double?
        Public Property activa2 As Double?
        Public Property activa3 As Double?
        Public Property activa4 As Double?
        Public Property activa5 As Double?
        Public Property activa6 As Double?
        Public Property reactiva1 As Double?
        Public Property reactiva2 As Double?
        Public Property reactiva3 As Double?
        Public Property reactiva4 As Double?
        Public Property reactiva5 As Double?
        Public Property reactiva6 As Double?
        Public Property potencia1 As Double?
        Public Property potencia2 As Double?
        Public Property potencia3 As Double?
        Public Property potencia4 As Double?
        Public Property potencia5 As Double?
        Public Property potencia6 As Double?
        Public Property codigoDHEquipoDeMedida As String
        Public Property codigoTipoLectura As String

        ''' <summary>
        ''' Static and FlattenHierarchy add nothing here. Lectura declares no shared properties and
        ''' inherits none from Object, so only instance properties come back.
        ''' </summary>
        Public Function GetProperties() As System.Reflection.PropertyInfo()
            Dim myType As Type = Me.GetType()
            Return myType.GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.FlattenHierarchy)
        End Function

        Public Function GetPropertiesValues() As Object()
            Dim prI As System.Reflection.PropertyInfo() = GetProperties()
            Dim valores(prI.Length - 1) As Object
            For i As Integer = 0 To prI.GetUpperBound(0)
                valores(i) = Me.GetType().GetProperty(prI(i).Name).GetValue(Me, Nothing)
            Next

            Return valores
        End Function
    End Class

End Class
