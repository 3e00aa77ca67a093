''' <summary>
''' Loads the header of one invoice: reading period, tariff, calendar, contracted power, distributor
''' and the six per-period active-energy totals. It either queries the database for a customer and
''' invoice number or copies a row already fetched with the same columns. Both constructors fill the
''' fields the same way, take the aggregation from PerfiladoTarificador.ObtenerAgregacionPassPool,
''' zero the reactive consumption and mark the type as "ML". ReCalcularAgregacion then builds a
''' separate REE aggregation code from the distributor, voltage level, tariff name and power already
''' held in the fields, so it has to run after a constructor.
''' </summary>
Public Class FacturaML
    Friend NumeroFactura As String
    Friend FechaFactura As Date
    Friend DesdeFecha As Date
    Friend HastaFecha As Date
    Friend TipoFactura As String
    Friend CodigoCliente As Integer
    Friend NombreCliente As String
    Friend Agregacion As String
    ''' <summary>
    ''' Set only by ReCalcularAgregacion; it stays Nothing until that method is called.
    ''' </summary>
    Friend AgregacionREE As String
    Friend CodTarifa As Integer
    Friend NombreTarifa As String
    Friend UP As String
    Friend DH As Integer
    Friend CodCalendario As Integer
    Friend NombreCalendario As String
    ''' <summary>
    ''' Active-energy totals for periods 1 to 6, read from the TOTCONSUMOP1..P6 columns of the toll
    ''' invoice.
    ''' </summary>
    Friend ConsumoActivaP1 As Integer
    Friend ConsumoActivaP2 As Integer
    Friend ConsumoActivaP3 As Integer
    Friend ConsumoActivaP4 As Integer
    Friend ConsumoActivaP5 As Integer
    Friend ConsumoActivaP6 As Integer
    ''' <summary>
    ''' Reactive consumption is not read from the source row; both constructors set all six to zero.
    ''' </summary>
    Friend ConsumoReactivaP1 As Integer
    Friend ConsumoReactivaP2 As Integer
    Friend ConsumoReactivaP3 As Integer
    Friend ConsumoReactivaP4 As Integer
    Friend ConsumoReactivaP5 As Integer
    Friend ConsumoReactivaP6 As Integer
    ''' <summary>
    ''' Holds -1 when the source column is null; ObtenerAgregacionREE turns any negative value into
    ''' "0000".
    ''' </summary>
    Friend Distribuidora As Integer
    ''' <summary>
    ''' Holds 0 when the source column is null.
    ''' </summary>
    Friend Potencia As Double
    Friend NivelTension As Integer

    ''' <summary>
    ''' Fills the fields from the most recent matching invoice row, using the shared db connection
    ''' and CodigoEmpresa. If nothing matches, it returns early and leaves every field at its
    ''' default value.
    ''' </summary>
    Public Sub New(ByVal cliente As Integer, ByVal factura As String)
        Dim sql As String

        ' The inner join keeps a receipt only when a toll invoice exists for the same company,
        ' customer, year, month and number. The left joins let a missing subscriber, pool unit or
        ' calendar come through as nulls instead of dropping the row. Descending date order puts
        ' the newest row first.
        sql = "SELECT R.EMPRESA," _
         & " R.CODABONADO, " _
         & "  R.NOMBREABONADO," _
         & " R.IMPORTE," _
         & "      R.NumFactura," _
         & " R.FechaLecturaAnt," _
         & " R.FechaLectura," _
         & " R.AñoLectura, R.BimLectura, R.Fecha," _
         & "      R.TipoPeriodo," _
         & " R.Tarifa, R.NombreTarifa," _
         & " R.TextoDisriminador as Periodos, " _
         & "      F.TOTCONSUMOP1," _
         & " F.TOTCONSUMOP2," _
         & " F.TOTCONSUMOP3," _
         & " F.TOTCONSUMOP4," _
         & " F.TOTCONSUMOP5," _
         & " F.TOTCONSUMOP6, " _
         & "      U.CALENDARIO," _
         & " A.UNIDADPROGRAMACION," _
         & " C.DESCRIPCION AS NOMBRECALENDARIO," _
         & " F.EMPCUALIFICADOPEAJE AS DISTRIBUIDORA," _
         & " R.PCKW_AB as Potencia," _
         & " A.UnidadProgramacion as UP " _
         & " FROM RECIBOGRAFICO R " _
         & "      INNER JOIN FACTURAPEAJE F " _
         & "             ON R.EMPRESA=F.EMPRESA " _
         & "             AND R.CODABONADO=F.CODABONADO " _
         & "             AND R.AÑOLECTURA=F.AÑO " _
         & "             AND R.BIMLECTURA=F.MES " _
         & "             AND R.NUMFACTURA=F.NUMFACTURA " _
         & " LEFT JOIN ABONADOS A " _
         & "             ON R.EMPRESA=A.EMPRESA " _
         & "             AND R.CODABONADO=a.CODABONADO " _
         & " LEFT JOIN POOLUP U " _
         & "             ON A.EMPRESA=U.EMPRESA " _
         & "             AND A.UNIDADPROGRAMACION=U.CODIGO " _
         & " left join tipo_calendario c " _
         & "       on u.empresa=c.empresa and u.calendario=c.tipo_calendario " _
         & " WHERE R.EMPRESA=@EMPRESA " _
         & "          AND R.NumFactura=@NUMFACTURA " _
         & "          AND R.CODABONADO=@CODABONADO " _
         & " ORDER BY R.FECHA DESC"

        Dim comando As New SqlClient.SqlCommand(sql, db)

        comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        ' The invoice number arrives as a string but is sent as an integer parameter, so it must
        ' hold a whole number.
        comando.Parameters.Add("@numfactura", SqlDbType.Int).Value = factura
        comando.Parameters.Add("@codabonado", SqlDbType.Int).Value = cliente
        ' A timeout of zero makes the command wait without limit.
        comando.CommandTimeout = 0

        Dim dr As New SqlClient.SqlDataAdapter(comando)
        Dim dt As New DataTable

        dr.Fill(dt)

        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        Me.NumeroFactura = dt.Rows(0)("NumFactura").ToString
        Me.DesdeFecha = Format(dt.Rows(0)("FechaLEcturaAnt"), "dd/MM/yyyy")
        ' The period ends the day before the current reading date: a reading on 15/03/2020 gives
        ' HastaFecha 14/03/2020.
        Me.HastaFecha = Format(Date.Parse(dt.Rows(0)("FechaLectura")).AddDays(-1), "dd/MM/yyyy")
        Me.FechaFactura = Format(dt.Rows(0)("Fecha"), "dd/MM/yyy")
        ' Several Integer and Double fields are assigned from ToString results and depend on
        ' implicit string conversion.
        Me.CodigoCliente = dt.Rows(0)("CodAbonado").ToString
        Me.NombreCliente = dt.Rows(0)("NombreAbonado").ToString
        Me.CodTarifa = dt.Rows(0)("Tarifa").ToString
        Me.NombreTarifa = dt.Rows(0)("NombreTarifa").ToString
        ' A null calendar leaves CodCalendario at 0, while its name becomes an empty string
        ' through ToString.
        If Not dt.Rows(0)("Calendario") Is DBNull.Value Then
            Me.CodCalendario = dt.Rows(0)("Calendario").ToString
        End If
        Me.NombreCalendario = dt.Rows(0)("NombreCalendario").ToString
        If Not dt.Rows(0)("Potencia") Is DBNull.Value Then
            Me.Potencia = dt.Rows(0)("potencia").ToString
        Else : Me.Potencia = 0
        End If
        If Not dt.Rows(0)("Distribuidora") Is DBNull.Value Then
            Me.Distribuidora = dt.Rows(0)("Distribuidora")
        Else : Me.Distribuidora = -1
        End If

        Me.UP = dt.Rows(0)("UP").ToString

        ' CodigoCliente must already be set here, because the aggregation lookup is keyed by it.
        Me.Agregacion = PerfiladoTarificador.ObtenerAgregacionPassPool(Me.CodigoCliente)

        Me.ConsumoActivaP1 = dt.Rows(0)("TOTCONSUMOp1").ToString
        Me.ConsumoActivaP2 = dt.Rows(0)("TOTCONSUMOp2").ToString
        Me.ConsumoActivaP3 = dt.Rows(0)("TOTCONSUMOp3").ToString
        Me.ConsumoActivaP4 = dt.Rows(0)("TOTCONSUMOp4").ToString
        Me.ConsumoActivaP5 = dt.Rows(0)("TOTCONSUMOp5").ToString
        Me.ConsumoActivaP6 = dt.Rows(0)("TOTCONSUMOp6").ToString

        Me.ConsumoReactivaP1 = 0
        Me.ConsumoReactivaP2 = 0
        Me.ConsumoReactivaP3 = 0
        Me.ConsumoReactivaP4 = 0
        Me.ConsumoReactivaP5 = 0
        Me.ConsumoReactivaP6 = 0

        Me.TipoFactura = "ML"

    End Sub

    ''' <summary>
    ''' Expects a row with the same column names the query above produces. Only Calendario, Potencia
    ''' and Distribuidora are checked for DBNull.
    ''' </summary>
    Public Sub New(drRegistro As DataRow)

        Me.NumeroFactura = drRegistro("NumFactura").ToString
        Me.DesdeFecha = Format(drRegistro("FechaLEcturaAnt"), "dd/MM/yyyy")
        Me.HastaFecha = Format(Date.Parse(drRegistro("FechaLectura")).AddDays(-1), "dd/MM/yyyy")
        Me.FechaFactura = Format(drRegistro("Fecha"), "dd/MM/yyy")
        Me.CodigoCliente = drRegistro("CodAbonado").ToString
        Me.NombreCliente = drRegistro("NombreAbonado").ToString
        Me.CodTarifa = drRegistro("Tarifa").ToString
        Me.NombreTarifa = drRegistro("NombreTarifa").ToString
        If Not drRegistro("Calendario") Is DBNull.Value Then
            Me.CodCalendario = drRegistro("Calendario").ToString
        End If
        Me.NombreCalendario = drRegistro("NombreCalendario").ToString
        If Not drRegistro("Potencia") Is DBNull.Value Then
            Me.Potencia = drRegistro("potencia").ToString
        Else : Me.Potencia = 0
        End If
        If Not drRegistro("Distribuidora") Is DBNull.Value Then
            Me.Distribuidora = drRegistro("Distribuidora")
        Else : Me.Distribuidora = -1
        End If

        Me.UP = drRegistro("UP").ToString

        Me.Agregacion = PerfiladoTarificador.ObtenerAgregacionPassPool(Me.CodigoCliente)

        Me.ConsumoActivaP1 = drRegistro("TOTCONSUMOp1").ToString
        Me.ConsumoActivaP2 = drRegistro("TOTCONSUMOp2").ToString
        Me.ConsumoActivaP3 = drRegistro("TOTCONSUMOp3").ToString
        Me.ConsumoActivaP4 = drRegistro("TOTCONSUMOp4").ToString
        Me.ConsumoActivaP5 = drRegistro("TOTCONSUMOp5").ToString
        Me.ConsumoActivaP6 = drRegistro("TOTCONSUMOp6").ToString

        Me.ConsumoReactivaP1 = 0
        Me.ConsumoReactivaP2 = 0
        Me.ConsumoReactivaP3 = 0
        Me.ConsumoReactivaP4 = 0
        Me.ConsumoReactivaP5 = 0
        Me.ConsumoReactivaP6 = 0

        Me.TipoFactura = "ML"

    End Sub


    ''' <summary>
    ''' Concatenates seven parts: a 4-digit distributor, a 4-digit own-retailer code, DH "0", the
    ''' voltage code, the tariff, the discrimination code and the model. Example: distributor 21,
    ''' own retailer 5, level 9, tariff "2.0 DHA" gives "0021"+"0005"+"0"+"E1"+"2A"+"E2"+"05" =
    ''' "002100050E12AE205".
    ''' </summary>
    Private Function ObtenerAgregacionREE(ByVal EmpDistribuidora As Integer, ByVal NivelTension As Integer, ByVal NombreTarifa As String, ByVal Potencia As Double) As String
        ' Any runtime error is shown in a message box and Nothing is returned instead of a code.
        On Error GoTo L52

        Dim s1 As String
        Dim s3 As String
        Dim DH As String
        Dim Inst As String
        Dim NivelTensionC As String
        Dim Tarifa As String
        Dim Tarifa2 As String
        Dim Modelo As String
        Dim TarifaNombre As String = ""
        Dim i As Integer

        DH = "0"

        Dim V As Double

        ' A negative distributor, which is the null marker set by the constructors, becomes
        ' "0000".
        If EmpDistribuidora < 0 Then Inst = "0000" Else Inst = Format(Integer.Parse(EmpDistribuidora), "0000")



        Dim dt As New DataTable
        ' Takes the lowest CODIGO among the company's own retailers (PROPIA='S'). If there are
        ' none, the result is "0000".
        Dim sql As New SqlClient.SqlCommand("SELECT CODIGO FROM COMERCIALIZADORAS WHERE EMPRESA=@EMPRESA AND PROPIA='S' ORDER BY CODIGO ASC", db)
        sql.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim dr As New SqlClient.SqlDataAdapter(sql)
        dr.Fill(dt)

        If dt.Rows.Count <> 0 Then
            s1 = Format(dt.Rows(0)("CODIGO"), "0000")

        Else
            s1 = "0000"
        End If

        dt = Nothing
        dr = Nothing
        sql = Nothing

        i = 2
        NivelTensionC = "E0"


        ' Voltage level 9 maps to E1, levels 8 and 10 map to E2, and every other value, including
        ' 0, maps to E0.
        i = NivelTension

        Select Case i
            Case 1 To 7
                NivelTensionC = "E0"
            Case 11 To 17
                NivelTensionC = "E0"
            Case 9
                NivelTensionC = "E1"
            Case 8, 10
                NivelTensionC = "E2"
            Case Else
                NivelTensionC = "E0"
        End Select

        ' Power is rounded to three decimals through Format and converted back to Double before
        ' the 50 and 10000 thresholds are compared.
        V = Format(Potencia, "###,##0.000")
        Tarifa = "2A"
        Tarifa2 = "E1"
        Modelo = "05"
        TarifaNombre = NombreTarifa
        ' Strips dots, spaces and every letter N, so "2.0 DHA" becomes "20DHA" before it is
        ' matched below.
        TarifaNombre = Replace(TarifaNombre, ".", "")
        TarifaNombre = Replace(TarifaNombre, " ", "")
        TarifaNombre = Replace(TarifaNombre, "N", "")
        TarifaNombre = Trim(TarifaNombre)

        ' A name matching no case keeps the defaults 2A, E1 and 05.
        Select Case UCase(TarifaNombre)
            Case "20A", "20AML"
                Tarifa = "2A"
                Tarifa2 = "E1"
                Modelo = "05"
            Case "20DHA", "20ADH", "20DHAML", "20ADHML"
                Tarifa = "2A"
                Tarifa2 = "E2"
                Modelo = "05"
            Case "21A", "21AML"
                Tarifa = "21"
                Tarifa2 = "E1"
                Modelo = "05"
            Case "21DHA", "21ADH", "21DHAML", "21ADHML"
                Tarifa = "21"
                Tarifa2 = "E2"
                Modelo = "05"
            Case "20DHS", "20HDS", "20DHSML", "20HDSML"
                Tarifa = "2A"
                Tarifa2 = "E3"
                Modelo = "05"
            Case "21DHS", "21HDS", "21DHSML", "21HDSML"
                Tarifa = "21"
                Tarifa2 = "E3"
                Modelo = "05"
            Case "30A", "N30A", "30AML", "N30AML"
                Tarifa = "30"
                Tarifa2 = "E3"
                ' Power above 50 selects model 03; exactly 50 or less selects 04.
                If V > 50 Then
                    Modelo = "03"
                Else : Modelo = "04"
                End If
            Case "31A", "31", "N31A", "31AML", "31ML", "N31AML"
                Tarifa = "31"
                Tarifa2 = "E3"
                If V > 50 Then
                    Modelo = "03"
                Else : Modelo = "04"
                End If
            Case "61", "62", "63", "61A", "62A", "63A", "61ML", "62ML", "63ML", "61AML", "62AML", "63AML"
                ' Keeps only the digits of a 6.x tariff: "61AML" loses "A" and then "ML", leaving
                ' "61".
                Tarifa = UCase(TarifaNombre).Replace("A", "").Replace(".", "").Replace(" ", "").Replace("ML", "")
                Tarifa2 = "G0"
                ' Power of 10000 or more selects model 01; anything lower selects 02.
                If V >= 10000 Then
                    Modelo = "01"
                Else : Modelo = "02"
                End If
        End Select

        s3 = Inst & s1 & DH & NivelTensionC & Tarifa & Tarifa2 & Modelo
        ObtenerAgregacionREE = s3
        Return ObtenerAgregacionREE

' Error handler target. The caller receives Nothing after the message is shown.
L52:    MessageBox.Show(Err.Description, "Welnerio")
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the REE code built from the current field values. Errors inside ObtenerAgregacionREE
    ''' are handled there and leave AgregacionREE as Nothing; any other exception is shown in a
    ''' message box.
    ''' </summary>
    Public Sub ReCalcularAgregacion()
        Try
            Me.AgregacionREE = Me.ObtenerAgregacionREE(Me.Distribuidora, Me.NivelTension, Me.NombreTarifa, Me.Potencia)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

End Class
