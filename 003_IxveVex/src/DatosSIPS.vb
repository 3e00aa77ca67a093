' Holds one supply point's data (dates, client, tariff, power, voltage level, distributor and
' consumption for periods P1 to P6) and derives its aggregation code. Callers fill the Friend
' fields through the untyped p-properties and then call ReCalcularAgregacion, which passes four of
' them to ObtenerAgregacionREE and stores the result in AgregacionREE. The lookup also depends on
' shared state outside the class: the connection Datos.db and the company Datos.CodigoEmpresa.
' Changing an input does not recompute the code on its own.
Imports System.Data.SqlClient

Public Class DatosSIPS
    Friend DesdeFecha As Date
    Friend HastaFecha As Date
    Friend CodigoCliente As Integer
    Friend AgregacionREE As String
    Friend CodTarifa As Integer
    Friend NombreTarifa As String
    Friend UP As String
    Friend CodCalendario As Integer
    ''' <summary>
    ''' Consumption per period is stored but not read by the aggregation logic here.
    ''' </summary>
    Friend ConsumoActivaP1 As Integer
    Friend ConsumoActivaP2 As Integer
    Friend ConsumoActivaP3 As Integer
    Friend ConsumoActivaP4 As Integer
    Friend ConsumoActivaP5 As Integer
    Friend ConsumoActivaP6 As Integer
    Friend Distribuidora As Integer
    Friend Potencia As Double
    Friend NivelTension As Integer

    ''' <summary>
    ''' Concatenates CodigoDistribuidora, ComercializadoraREE, TipoObtencion, CodigoProvincia,
    ''' Tarifa, CodigoPais and CodigoSegmento in that order.
    ''' </summary>
    Private Function ObtenerAgregacionREE(EmpDistribuidora As Integer, NivelTension As Integer, NombreTarifa As String,
                    Potencia As Double) As String
        ' Any failing statement other than the retailer query is skipped and the next one runs. If the company has no own
        ' retailer, the retailer part is "0000".
        On Error GoTo fallo
        Dim res As String = ""
        Dim CodigoPais As String
        Dim CodigoProvincia As String
        Dim Tarifa As String
        Dim CodigoSegmento As String
        Dim aux As Integer
        Dim TipoObtencion As String
        Dim TarifaRef As String = ""
        Dim Consumo As Double
        TipoObtencion = "0"
        Dim CodigoDistribuidora As String
        Dim ComercializadoraREE As String
        ' Pads the distributor to four digits, so 21 gives "0021"; numbers above 9999 keep all
        ' their digits and lengthen the code.
        CodigoDistribuidora = Format(Integer.Parse(EmpDistribuidora), "0000")
        Dim Tabla As New DataTable
        Dim ComandoGeneral As New SqlCommand("SELECT CODIGO FROM COMERCIALIZADORAS WHERE EMPRESA=" &
                        "@EMPRESA AND PROPIA='S' ORDER BY CODIGO ASC",
                        Datos.db)
        ComandoGeneral.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        Dim adaptador As New SqlDataAdapter(ComandoGeneral)
        ' With trapping off, a Fill failure propagates to the caller instead of being resumed.
        On Error GoTo 0
        adaptador.Fill(Tabla)
        On Error GoTo fallo
        If Tabla.Rows.Count <> 0 Then
            ' When the company has several own retailers, only the lowest CODIGO is used, padded
            ' like the distributor: 5 gives "0005".
            ComercializadoraREE = Format(Tabla.Rows(0).Item("CODIGO"), "0000")
        Else
            ComercializadoraREE = "0000"
        End If
        Tabla = Nothing
        adaptador = Nothing
        ComandoGeneral = Nothing
        aux = 2
        CodigoProvincia = "E0"
        aux = NivelTension
        ' Level 9 maps to "E1" and levels 8 and 10 to "E2"; every other level, including the
        ' listed ranges, gives "E0".
        Select Case aux
            Case 1 To 7
                CodigoProvincia = "E0"
            Case 11 To 17
                CodigoProvincia = "E0"
            Case 9
                CodigoProvincia = "E1"
            Case 8, 10
                CodigoProvincia = "E2"
            Case Else
                CodigoProvincia = "E0"
        End Select
        ' Potencia is formatted to three decimals and converted back to Double; this is the only
        ' figure compared against the segment thresholds of 50 and 10000.
        Consumo = Format(Potencia, "###,##0.000")
        ' These defaults apply to any tariff name that matches no case below.
        Tarifa = "2A"
        CodigoPais = "E1"
        CodigoSegmento = "05"

        ' Normalising drops dots, spaces and uppercase N before matching, so "3.0A" becomes "30A"
        ' and "2.0 DHA" becomes "20DHA".
        TarifaRef = NombreTarifa
        TarifaRef = Replace(TarifaRef, ".", "")
        TarifaRef = Replace(TarifaRef, " ", "")
        TarifaRef = Replace(TarifaRef, "N", "")
        TarifaRef = Trim(TarifaRef)


        Select Case UCase(TarifaRef)
            Case "20A"
                Tarifa = "2A"
                CodigoPais = "E1"
                CodigoSegmento = "05"
            Case "20DHA", "20ADH"
                Tarifa = "2A"
                CodigoPais = "E2"
                CodigoSegmento = "05"
            Case "21A"
                Tarifa = "21"
                CodigoPais = "E1"
                CodigoSegmento = "05"
            Case "21DHA", "21ADH"
                Tarifa = "21"
                CodigoPais = "E2"
                CodigoSegmento = "05"
            Case "20DHS", "20HDS"
                Tarifa = "2A"
                CodigoPais = "E3"
                CodigoSegmento = "05"
            Case "21DHS", "21HDS"
                Tarifa = "21"
                CodigoPais = "E3"
                CodigoSegmento = "05"
            Case "30A", "N30A"
                Tarifa = "30"
                CodigoPais = "E3"
                ' A power of exactly 50 falls in segment "04"; only values above 50 give "03".
                If Consumo > 50 Then
                    CodigoSegmento = "03"
                Else
                    CodigoSegmento = "04"
                End If
            Case "31A", "31", "N31A"
                Tarifa = "31"
                CodigoPais = "E3"
                If Consumo > 50 Then
                    CodigoSegmento = "03"
                Else
                    CodigoSegmento = "04"
                End If
            Case "61", "62", "63", "61A", "62A", "63A"
                ' For 6.x tariffs the tariff part is the name without A, so "61A" gives "61";
                ' segment "01" starts at 10000 inclusive.
                Tarifa = UCase(TarifaRef).Replace("A", "").Replace(".", "").Replace(" ", "")
                CodigoPais = "G0"
                If Consumo >= 10000 Then
                    CodigoSegmento = "01"
                Else
                    CodigoSegmento = "02"
                End If
            ' The TD tariffs keep the default segment "05" and use the first two characters as the
            ' tariff, so "2.0TD" gives "20" with "E3".
            Case "20TD"
                CodigoPais = "E3"
                Tarifa = TarifaRef.Substring(0, 2)
            Case "30TD", "61TD", "62TD", "63TD", "64TD"
                CodigoPais = "E6"
                Tarifa = TarifaRef.Substring(0, 2)
            Case "30TDVE", "60TDVE"
                CodigoPais = "VE"
                Tarifa = TarifaRef.Substring(0, 2)

        End Select

        ' Example: distributor 21, retailer 5, level 9, tariff "3.0A" and power 60 give
        ' "0021"+"0005"+"0"+"E1"+"30"+"E3"+"03" = "002100050E130E303".
        res = CodigoDistribuidora & ComercializadoraREE & TipoObtencion & CodigoProvincia & Tarifa & CodigoPais & CodigoSegmento
        ObtenerAgregacionREE = res

        Exit Function
fallo:
        ' Resumes after the failing statement, so a failed step leaves that part at its earlier
        ' value.
        Resume Next
    End Function

    Public Sub ReCalcularAgregacion()
        Try
            ' Reads the current field values; because any exception is swallowed, AgregacionREE
            ' keeps its previous value when the retailer query fails.
            AgregacionREE = ObtenerAgregacionREE(Me.Distribuidora, Me.NivelTension, Me.NombreTarifa, Me.Potencia)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' These properties have no declared type, so they are Object; an assigned value is converted
    ''' to the field's type and throws if it cannot be converted.
    ''' </summary>
    Public Property pFechaDesde
        Get
            Return DesdeFecha
        End Get
        Set(ByVal Value)
            DesdeFecha = Value
        End Set
    End Property

    Public Property pFechaHasta
        Get
            Return HastaFecha
        End Get
        Set(ByVal Value)
            HastaFecha = Value
        End Set
    End Property

    Public Property pCliente
        Get
            Return CodigoCliente
        End Get
        Set(ByVal Value)
            CodigoCliente = Value
        End Set
    End Property

    ''' <summary>
    ''' An assignment here holds until ReCalcularAgregacion runs again.
    ''' </summary>
    Public Property pAgregacion
        Get
            Return AgregacionREE
        End Get
        Set(ByVal Value)
            AgregacionREE = Value
        End Set
    End Property

    Public Property pCodTarifa
        Get
            Return CodTarifa
        End Get
        Set(ByVal Value)
            CodTarifa = Value
        End Set
    End Property

    Public Property pNombreTarifa
        Get
            Return NombreTarifa
        End Get
        Set(ByVal Value)
            NombreTarifa = Value
        End Set
    End Property

    Public Property pUP
        Get
            Return UP
        End Get
        Set(ByVal Value)
            UP = Value
        End Set
    End Property

    Public Property pCalendario
        Get
            Return CodCalendario
        End Get
        Set(ByVal Value)
            CodCalendario = Value
        End Set
    End Property

    Public Property pDistribuidora
        Get
            Return Distribuidora
        End Get
        Set(ByVal Value)
            Distribuidora = Value
        End Set

    End Property


    Public Property pPotencia
        Get
            Return Potencia
        End Get
        Set(ByVal Value)
            Potencia = Value
        End Set
    End Property

    Public Property pTension
        Get
            Return NivelTension
        End Get
        Set(ByVal Value)
            NivelTension = Value
        End Set
    End Property


    ''' <summary>
    ''' The consumption fields are Integer, so a fractional value is rounded when assigned.
    ''' </summary>
    Public Property pConsumoP1
        Get
            Return ConsumoActivaP1
        End Get
        Set(ByVal Value)
            ConsumoActivaP1 = Value
        End Set
    End Property

    Public Property pConsumoP2
        Get
            Return ConsumoActivaP2
        End Get
        Set(ByVal Value)
            ConsumoActivaP2 = Value
        End Set
    End Property

    Public Property pConsumoP3
        Get
            Return ConsumoActivaP3
        End Get
        Set(ByVal Value)
            ConsumoActivaP3 = Value
        End Set
    End Property

    Public Property pConsumoP4
        Get
            Return ConsumoActivaP4
        End Get
        Set(ByVal Value)
            ConsumoActivaP4 = Value
        End Set
    End Property

    Public Property pConsumoP5
        Get
            Return ConsumoActivaP5
        End Get
        Set(ByVal Value)
            ConsumoActivaP5 = Value
        End Set
    End Property

    Public Property pConsumoP6
        Get
            Return ConsumoActivaP6
        End Get
        Set(ByVal Value)
            ConsumoActivaP6 = Value
        End Set
    End Property
End Class
