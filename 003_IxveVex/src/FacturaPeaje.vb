''' <summary>
''' Loads one purchase toll invoice for a given client code and invoice number, scoped to the
''' current company, into Friend fields. The constructor runs one parameterised query, reads only
''' the first row of the result, and copies the invoice number, billing period, issue date, client,
''' tariff, calendar and six per-period active consumptions into the fields. The aggregation value
''' comes from a separate call keyed by the client code read from that row. Reactive consumptions
''' are zeroed and the invoice type fixed, and the fields are filled only at construction.
''' </summary>
Public Class FacturaPeaje
    Friend NumeroFactura As String
    Friend FechaFactura As Date
    ''' <summary>
    ''' DesdeFecha is the previous reading date; HastaFecha is one day before the current reading
    ''' date, so consecutive invoices do not share a day.
    ''' </summary>
    Friend DesdeFecha As Date
    Friend HastaFecha As Date
    Friend TipoFactura As String
    Friend CodigoCliente As Integer
    Friend NombreCliente As String
    Friend Agregacion As String
    Friend CodTarifa As Integer
    Friend NombreTarifa As String
    Friend DH As Integer
    Friend CodCalendario As Integer
    Friend NombreCalendario As String
    ''' <summary>
    ''' Active consumption for periods 1 to 6, taken from the TOTCONSUMO columns of the toll invoice
    ''' row.
    ''' </summary>
    Friend ConsumoActivaP1 As Integer
    Friend ConsumoActivaP2 As Integer
    Friend ConsumoActivaP3 As Integer
    Friend ConsumoActivaP4 As Integer
    Friend ConsumoActivaP5 As Integer
    Friend ConsumoActivaP6 As Integer
    ''' <summary>
    ''' Reactive consumption is never read from the database; the constructor sets every period to
    ''' zero.
    ''' </summary>
    Friend ConsumoReactivaP1 As Integer
    Friend ConsumoReactivaP2 As Integer
    Friend ConsumoReactivaP3 As Integer
    Friend ConsumoReactivaP4 As Integer
    Friend ConsumoReactivaP5 As Integer
    Friend ConsumoReactivaP6 As Integer
    Sub New(ByVal cliente As Integer, ByVal factura As String)
        ' The inner join keeps only receipts that have a toll invoice with the same company,
        ' supplier, series and number. The left joins keep the receipt even when the subscriber,
        ' pool, calendar or tariff is missing, leaving those columns null. The tariff code is
        ' reached in two steps: receipt tariff name to tarifaxml, then that row's code to
        ' tarifaspeajes. Sorting by Fecha descending makes row 0 the latest receipt.
        Dim sql As String = "SELECT R.EMPRESA, R.CODABONADO,   R.NOMBREABONADO, R.IMPORTE,                               " _
            & "	R.Numero as NumFactura, R.FechaLecturaAnt, R.FechaLectura, R.AñoLectura, R.BimLectura, R.Fecha,           " _
            & "	R.TipoPeriodo, P.CODIGO AS Tarifa, P.tEXTO AS NombreTarifa, R.TextoDisriminador as Periodos,                       " _
            & "	F.TOTCONSUMOP1, F.TOTCONSUMOP2, F.TOTCONSUMOP3, F.TOTCONSUMOP4, F.TOTCONSUMOP5, F.TOTCONSUMOP6, " _
            & "	U.CALENDARIO, A.UNIDADPROGRAMACION, C.DESCRIPCION AS NOMBRECALENDARIO                                                              FROM RECIBOGRAFICOCOMPRAS R                                                                               " _
            & "	INNER JOIN FACTURAPEAJECOMPRAS F                                                                       " _
            & "		ON R.EMPRESA=F.EMPRESA                                                                      " _
            & "		AND R.PROVEEDOR=F.PROVEEDOR                                                                      " _
            & "		AND R.SERIE=F.SERIE " _
            & "		AND R.NUMERO=F.NUMERO " _
            & "	LEFT JOIN ABONADOS A                                                                            " _
            & "		ON R.EMPRESA=A.EMPRESA                                                                      " _
            & "		AND R.CODABONADO=a.CODABONADO                                                               " _
            & "	LEFT JOIN POOLUP U                                                                              " _
            & "		ON A.EMPRESA=U.EMPRESA                                                                      " _
            & "		AND A.UNIDADPROGRAMACION=U.CODIGO                                                            " _
            & "left join tipo_calendario c        on u.empresa=c.empresa and u.calendario=c.tipo_calendario " _
            & " left join tarifasaccesocne t on r.empresa=T.empresa and r.nombretarifa=t.tarifaxml" _
            & " left join tarifaspeajes p on t.empresa=p.empresa and t.codigo=p.codigo " _
            & " WHERE R.EMPRESa = @empresa                                                                  " _
            & "	AND R.numero=@numfactura                                                                      " _
            & "	AND R.CODABONADO=@codabonado                                                                             order by R.Fecha DESC"
        Dim cmd As New SqlClient.SqlCommand(sql, Datos.db)
        cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
        cmd.Parameters.Add("@numfactura", SqlDbType.NVarChar).Value = factura
        cmd.Parameters.Add("@codabonado", SqlDbType.Int).Value = cliente
        ' A timeout of zero makes the command wait without limit.
        cmd.CommandTimeout = 0
        Dim Adaptador As New SqlClient.SqlDataAdapter(cmd)
        Dim Lector As New DataTable
        ' With no matching row, the Rows(0) reads below raise an exception.
        Adaptador.Fill(Lector)

        'NUMERO DE FACTURA
        NumeroFactura = Lector.Rows(0).Item("NumFactura").ToString

        'FECHAS DE DESDE HASTA FECHA EMISION
        DesdeFecha = Format(Lector.Rows(0).Item("FechaLEcturaAnt"), "dd/MM/yyyy")

        ' The reading date is parsed and moved back one day, e.g. a reading on 15/03/2024 gives an
        ' end date of 14/03/2024.
        HastaFecha = Format(DateTime.Parse(Lector.Rows(0).Item("FechaLectura")).AddDays(-1), "dd/MM/yyyy")

        FechaFactura = Format(Lector.Rows(0).Item("Fecha"), "dd/MM/yyy")

        '/////CODIGO Y NOMBRE DE CLIENTE
        CodigoCliente = Lector.Rows(0).Item("CodAbonado").ToString
        NombreCliente = Lector.Rows(0).Item("NombreAbonado").ToString
        '/////////////////////////////////////////////////////////
        '/////TARIFA
        If Not IsDBNull(Lector.Rows(0).Item("Tarifa")) Then CodTarifa = Lector.Rows(0).Item("Tarifa").ToString
        NombreTarifa = Lector.Rows(0).Item("NombreTarifa").ToString
        '/////Calendario
        If Not IsDBNull(Lector.Rows(0).Item("Calendario")) Then CodCalendario = Lector.Rows(0).Item("Calendario").ToString
        NombreCalendario = Lector.Rows(0).Item("NombreCalendario").ToString
        ' Must run after CodigoCliente is set, since it is the key passed in.
        Agregacion = PerfiladoTarificador.ObtenerAgregacionPassPool(CodigoCliente)
        '///////////////////CONSUMOS
        ConsumoActivaP1 = Lector.Rows(0).Item("TOTCONSUMOp1").ToString
        ConsumoActivaP2 = Lector.Rows(0).Item("TOTCONSUMOp2").ToString
        ConsumoActivaP3 = Lector.Rows(0).Item("TOTCONSUMOp3").ToString
        ConsumoActivaP4 = Lector.Rows(0).Item("TOTCONSUMOp4").ToString
        ConsumoActivaP5 = Lector.Rows(0).Item("TOTCONSUMOp5").ToString
        ConsumoActivaP6 = Lector.Rows(0).Item("TOTCONSUMOp6").ToString

        ConsumoReactivaP1 = 0
        ConsumoReactivaP2 = 0
        ConsumoReactivaP3 = 0
        ConsumoReactivaP4 = 0
        ConsumoReactivaP5 = 0
        ConsumoReactivaP6 = 0

        ' Marks the object as this invoice kind.
        TipoFactura = "FP"


    End Sub

End Class
