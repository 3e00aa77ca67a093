' Reads per-company settings and reference data from SQL Server for this invoice form, filtering
' every query by CodigoEmpresa over the shared connection db. Each function returns a fixed
' fallback value when no row matches or an exception occurs. Most flag functions read one column
' of the empresa row and return it as a Long, with 0 covering disabled, NULL, missing and failed
' alike. ExistePendienteCambio also writes the shared fields DiasLectura1, DiasLectura2 and
' FechaInicioLectura2, and only does so when it finds a match. The tax helpers combine today's
' date, the supply's contracted power and a monthly market average to choose a reduced VAT rate or
' electricity tax.
Imports System.Data.SqlClient

Partial Public Class FacturasXmlV3
    Inherits Form

#Region "Definicion de objetos"
#End Region

    ' Función Global para calcular la Fecha inicio del Cambio de la V3
    Public Function CalcularFechaV3() As Date
        Try
            ' The sentinel date is set first so that every Exit Try and the Catch leave a defined
            ' result meaning no V3 change was found.
            CalcularFechaV3 = "01/01/1900"
            ' TOP 1 has no ORDER BY, so if several historical rows carry cambioV3=1 the server
            ' decides which date comes back.
            Dim a As New SqlCommand("Select top 1 FechaTraspaso from [abonados historico] where empresa=@Empresa and cambioV3=1  ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try
            ' A NULL FechaTraspaso keeps the sentinel instead of failing the Date conversion
            ' below.
            If IsDBNull(dt.Rows(0)("FechaTraspaso")) = True Then Exit Try

            CalcularFechaV3 = dt.Rows(0)("FechaTraspaso")
        Catch ex As Exception
            CalcularFechaV3 = "01/01/1900"
        End Try
    End Function


#Region "Funciones Globales para Ver si tenemos Mensajes en las Facturas"

    ' Función Global para Ver si tenemos Mensajes en las Facturas
    Public Function MensajesFacturacionF1() As Long
        Try
            MensajesFacturacionF1 = 0
            ' ISNULL turns a NULL column into 0 so the later Long conversion cannot fail on
            ' DBNull. A missing company row is handled by the row-count check instead.
            Dim a As New SqlCommand("Select isnull(MensajesFacturacionF1,0) as MensajesFacturacionF1 from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            ' The value is converted implicitly to Long. A non-numeric value would throw and be
            ' turned into 0 by the Catch.
            MensajesFacturacionF1 = dt.Rows(0)("MensajesFacturacionF1")
        Catch ex As Exception
            MensajesFacturacionF1 = 0
        End Try
    End Function

    ' Función Global para Cerrar F1 al Traspasar
    Public Function CerrarF1() As Long
        Try
            ' Same pattern as MensajesFacturacionF1, so 0 stands for a NULL column, a missing
            ' company row or a query error, and callers cannot tell these apart.
            CerrarF1 = 0
            Dim a As New SqlCommand("Select isnull(CerrarF1,0) as CerrarF1 from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            CerrarF1 = dt.Rows(0)("CerrarF1")
        Catch ex As Exception
            CerrarF1 = 0
        End Try
    End Function

#End Region

    ' Función Global para Crear Lecturas Regularizadoras por Diferencia Estimado-Real
    Public Function CrearLecturaRegularizadora() As Long
        Try
            CrearLecturaRegularizadora = 0
            ' Only the company's column differs from the other flag readers. Nonzero enables the
            ' behaviour and 0 is the fallback.
            Dim a As New SqlCommand("Select isnull(CrearLecturaRegularizadora,0) as CrearLecturaRegularizadora from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            CrearLecturaRegularizadora = dt.Rows(0)("CrearLecturaRegularizadora")
        Catch ex As Exception
            CrearLecturaRegularizadora = 0
        End Try
    End Function

    ' Función Global para Prorratear en el Cambio de beneficiario la Energia y las Potencias
    Public Function ProrratearLecturasCambioTitular() As Long
        Try
            ProrratearLecturasCambioTitular = 0
            ' Reads the company's proration flag with the same 0 fallback for NULL, no row or
            ' error.
            Dim a As New SqlCommand("Select isnull(ProrratearLecturasCambioTitular,0) as ProrratearLecturasCambioTitular from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            ProrratearLecturasCambioTitular = dt.Rows(0)("ProrratearLecturasCambioTitular")
        Catch ex As Exception
            ProrratearLecturasCambioTitular = 0
        End Try
    End Function

    ' Función Global para generar las Facturas Rectificativas para IVA e IE
    Public Function FacturaRectificativaIVAIE() As Long
        Try
            FacturaRectificativaIVAIE = 0
            ' Reads the company's flag for rectifying invoices, defaulting to 0.
            Dim a As New SqlCommand("Select isnull(FacturaRectificativaIVAIE,0) as FacturaRectificativaIVAIE from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            FacturaRectificativaIVAIE = dt.Rows(0)("FacturaRectificativaIVAIE")
        Catch ex As Exception
            FacturaRectificativaIVAIE = 0
        End Try
    End Function

    ' Si nos encontramos con una Alta a consecuencia de un cambio, el ABO se crea con una fecho de Alta (la verdadera del cambio), hay que Recalcular la Fechha de Lectura1 y la de Lectura2
    ' la Lectura1, que es la inmediatamente anterior a la última que tuvo, puede que sea varios meses antes, por eso hay que calcular los Dias de Lectura1 con respecto de la FechaDesdeFacturacion
    ' mientras que la segunda lectura, la más actual, hay que calcularla con respecto de la FechaAltaComer que nos ofrece el comercializador con dicha Alta (puede ser distinta de la verdadera)
    Public Function ExistePendienteCambio(CUPS As String, FechaDesde As Date, FechaHasta As Date) As Long
        Try
            ExistePendienteCambio = 0
            ' Matches a pending 'Alta' subscriber with Aplimax 'P' whose FechaAltaComer lies
            ' inside the inclusive FechaDesde–FechaHasta range. Only the first 20 characters of
            ' the CUPS are compared.
            Dim a As New SqlCommand("Select Abonados.CodAbonado,Abonados.FechaAltaComer from Abonados where empresa=@Empresa and " & _
                                    " left(Abonados.cups, 20) =@Cups" & _
                                    " and condabo='Alta' and isnull(Abonados.Aplimax,'')='P'" & _
                                    " and Abonados.FechaAltaComer>=@FechaDesde and Abonados.FechaAltaComer<=@FechaHasta ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' Substring(0, 20) throws for a CUPS shorter than 20 characters, and the Catch then
            ' returns 0 without touching the shared day fields.
            a.Parameters.Add("@Cups", SqlDbType.NVarChar).Value = CUPS.Substring(0, 20)
            a.Parameters.Add("@FechaDesde", SqlDbType.Date).Value = FechaDesde
            a.Parameters.Add("@FechaHasta", SqlDbType.Date).Value = FechaHasta
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            ' Example: FechaAltaComer 10 days after FechaDesde and FechaHasta 30 days after.
            ' DiasLectura1 is 10; with EI set, the second reading starts one day earlier (day 9),
            ' DiasLectura1 becomes 9 and DiasLectura2 is 21. Without EI it starts on day 10 and
            ' DiasLectura2 is 20.
            DiasLectura1 = DateDiff("d", FechaDesde, dt.Rows(0)("FechaAltaComer"))
            If EI = True Then
                FechaInicioLectura2 = DateAdd("d", -1, dt.Rows(0)("FechaAltaComer"))
                DiasLectura1 = DiasLectura1 - 1
            Else
                FechaInicioLectura2 = dt.Rows(0)("FechaAltaComer")
            End If
            DiasLectura2 = DateDiff("d", FechaInicioLectura2, FechaHasta)
            ' With several matches, only the first returned row's code and dates are used.
            ExistePendienteCambio = dt.Rows(0)("CodAbonado")
        Catch ex As Exception
            ExistePendienteCambio = 0
        End Try
    End Function

#Region "Limpiarlo"

    Private Sub BtnCerrar_Click(sender As Object, e As EventArgs) Handles BtnCerrar.Click
        Try
            ' Without a selection there is nothing to close, so the user is told and no command
            ' runs.
            If gridDatos.SelectedRows.Count = 0 Then
                MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
                Exit Sub
            End If

            If Not (MessageBox.Show("¿Desea cerrar los Ficheros Seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.Yes) Then
                Exit Sub
            End If

            ' Each selected row gets its own UPDATE keyed by company, file name, import date and
            ' CUPS, marking it Cerrado='S'.
            For Fila = 0 To gridDatos.SelectedRows.Count - 1
                Dim aj As New SqlCommand("UPDATE ControlClientesDFacturas SET Cerrado='S' where Empresa=@empresa and NombreFichero = @NombreFichero and FechaImportacion=@FechaImportacion and cups=@cups ", db)
                ' Values are read late-bound through the grid's DataSource, so these column names
                ' must match the bound table exactly. Otherwise the call throws and the loop stops
                ' at the message below.
                aj.Parameters.Add("@NombreFichero", SqlDbType.NVarChar).Value = gridDatos.DataSource.rows(gridDatos.SelectedRows(Fila)).item("Nombre Fichero")
                aj.Parameters.Add("@Cups", SqlDbType.NVarChar).Value = gridDatos.DataSource.rows(gridDatos.SelectedRows(Fila)).item("Cups")
                aj.Parameters.Add("@FechaImportacion", SqlDbType.NVarChar).Value = gridDatos.DataSource.rows(gridDatos.SelectedRows(Fila)).item("Fecha Importacion")
                aj.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' The shared connection is opened only if it is not already open, and it is left
                ' open afterwards.
                If db.State = ConnectionState.Open Then
                Else
                    db.Open()
                End If
                ' Rows are updated one statement at a time with no transaction, so an error
                ' partway leaves the earlier rows already closed.
                aj.ExecuteNonQuery()
            Next

            MessageBox.Show("Datos cerrados", "Welnerio")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

#End Region

#Region "CopyBackup"

    ' Devuelve el tipo de IVA reducido del RD 12/2021 que corresponde aplicar, o 0 si no procede
    Private Function IVARD1221(FechaFactura As Date, FechaLectura As Date, dtAbo As DataTable) As Long
        Try
            ' 0 means no reduced VAT applies and is what every Exit Try and the Catch return.
            IVARD1221 = 0
            Dim FechaInicioRD122021 As Date = "26/06/2021"
            Dim FechaFinRD122021 As Date = "30/06/2022"
            ' Formatting Now and converting back drops the time part, so the window checks compare
            ' today's date, not the invoice or reading date.
            Dim FechaActual As Date = Format(Now, "dd/MM/yyyy")
            If FechaActual < FechaInicioRD122021 Then Exit Try
            ' A contracted power above 10 in pckw_ab rules out the reduced rate.
            If dtAbo(0)("pckw_ab") > 10 Then Exit Try
            If IsDBNull(dtAbo(0)("TipoIva")) Then Exit Try
            ' Looks up the company's code for the supply's VAT class. A non-empty code other than
            ' "IV" returns 0, while an empty code or a missing row lets the check continue.
            Dim aj As New SqlCommand("Select isnull(tipoiva,'') as Tipoiva from tablaivaemp where [iva-emp]=@Empresa and [iva-cla]=@Clase", db)
            aj.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            aj.Parameters.AddWithValue("@Clase", dtAbo(0)("TipoIva"))
            Dim dt10 = New SqlDataAdapter(aj)
            Dim tb = New SqlCommandBuilder(dt10)
            Dim dt As New DataTable
            dt10.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt(0)("Tipoiva") <> "" Then
                    If Trim(dt(0)("TipoIva")) <> "IV" Then
                        Exit Try
                    End If
                End If
            End If

            ' The market price test uses the calendar month before the reading date.
            Dim FechaMesAnterior As Date = FechaLectura.AddMonths(-1)
            'Comprobar que el Precio medio del mercado diario del mes anterior es superior a 45 €/MW.
            aj = New SqlCommand("Select sum(isnull(hora1,0)+isnull(hora2,0)+isnull(hora3,0)+isnull(hora4,0)+isnull(hora5,0)+isnull(hora6,0)+isnull(hora7,0)+isnull(hora8,0)+isnull(hora9,0)+isnull(hora10,0)+isnull(hora11,0)+isnull(hora12,0)+isnull(hora13,0)+isnull(hora14,0)+isnull(hora15,0)+isnull(hora16,0)+isnull(hora17,0)+isnull(hora18,0)+isnull(hora19,0)+isnull(hora20,0)+isnull(hora21,0)+isnull(hora22,0)+isnull(hora23,0)+isnull(hora24,0)+isnull(hora25,0)) / case month(fecha) when 1 then 744 when 2 then (case when year(fecha) % 4 = 0 and (year(fecha) % 100 <> 0 or year(fecha) % 400 = 0) then 696 else 672 end) when 3 then 744 when 4 then 720 when 5 then 744 when 6 then 720 when 7 then 744 when 8 then 744 when 9 then 720 when 10 then 744 when 11 then 720 when 12 then 744 else 720 end as PrecioMedio From poolpreciosree where empresa=@Empresa and concepto='MDI' and month(fecha)=@Mes and year(fecha)=@Anio and month(fecha)=@Mes group by month(fecha),year(fecha)", db)
            aj.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            aj.Parameters.Add("@Mes", SqlDbType.Int).Value = Month(FechaMesAnterior)
            aj.Parameters.Add("@Anio", SqlDbType.Int).Value = Year(FechaMesAnterior)
            dt10 = New SqlDataAdapter(aj)
            tb = New SqlCommandBuilder(dt10)
            dt = New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count <> 0 Then
                ' Above 45 the rate is 10 while today is on or before the end date and 5 after it.
                ' An average of 45 or less falls through and returns 0.
                If dt(0)("PrecioMedio") > 45 Then
                    If FechaActual <= FechaFinRD122021 Then
                        Return 10
                    Else
                        Return 5
                    End If
                End If
            End If
        Catch ex As Exception
            IVARD1221 = 0
        End Try
    End Function

    ' Indica si la fecha actual está dentro del periodo de Impuesto Eléctrico reducido
    Private Function ImpuestoElectricoReducido(FechaFactura As Date, dtAbo As DataTable) As Boolean
        Try
            ' True only when today lies inclusively between the start date and the company's
            ' configured end date from CalcularFechaFinIE.
            ImpuestoElectricoReducido = False
            'El Impuesto Eléctrico se aplica reducido desde el 16 de septiembre de 2021 hasta la Fecha fin configurada en la empresa.
            Dim FechaInicioReducida As Date = "16/09/2021"
            Dim FechaFinReducida As Date = CalcularFechaFinIE()
            Dim FechaActual As Date = Format(Now, "dd/MM/yyyy")
            ' Both bounds are inclusive, so the start and end days themselves still count as
            ' reduced.
            If FechaActual < FechaInicioReducida Or FechaActual > FechaFinReducida Then Exit Try
            Return True
        Catch ex As Exception
            ImpuestoElectricoReducido = False
        End Try
    End Function

    ' Obtiene la Fecha hasta la que se aplica la Reducción del IE
    Public Function CalcularFechaFinIE() As Date
        ' The fallback end date is assigned before the Try so that a missing row, a NULL column or
        ' the empty Catch all return it.
        CalcularFechaFinIE = "31/12/2021"
        Try
            Dim a As New SqlCommand("Select FechaHastaReduccionIE from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)
            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try
            If IsDBNull(dt.Rows(0)("FechaHastaReduccionIE")) = True Then Exit Try
            CalcularFechaFinIE = dt.Rows(0)("FechaHastaReduccionIE")
        Catch ex As Exception
        End Try
    End Function

    ' Función Global para Ver si nos vamos a recaudar los F1
    Public Function F1Recaptado() As Long
        Try
            ' Reads the company's F1 collection flag, returning 0 on NULL, no row or error.
            F1Recaptado = 0
            Dim a As New SqlCommand("Select isnull(F1Recaptado,0) as F1Recaptado from empresa where codigoempresa=@Empresa   ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try

            F1Recaptado = dt.Rows(0)("F1Recaptado")
        Catch ex As Exception
            F1Recaptado = 0
        End Try
    End Function

    ' Función Global para saber cómo generar el Mensaje Global de Factura
    Public Function MensajeGlobalFacturaF1Existente() As Boolean
        Try
            MensajeGlobalFacturaF1Existente = False
            Dim a As New SqlCommand("Select MensajeGlobalFacturaF1Existente from Empresa where codigoempresa=@Empresa  ", db)
            a.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt10 = New SqlDataAdapter(a)
            Dim dt As New DataTable
            dt10.Fill(dt)

            If dt.Rows.Count = 0 Then Exit Try
            If dt.Rows.Count = 0 Then Exit Try
            If IsDBNull(dt.Rows(0)("MensajeGlobalFacturaF1Existente")) = True Then Exit Try
            ' Only an exact value of 1 gives True. Any other value, NULL, a missing row or an
            ' error leaves False.
            If dt.Rows(0)("MensajeGlobalFacturaF1Existente") = 1 Then MensajeGlobalFacturaF1Existente = True
        Catch ex As Exception
        End Try
    End Function

#End Region

End Class
