' Reads company-level settings and billing data for the company in Datos.CodigoEmpresa through the
' shared connection Datos.db, and closes selected invoice files from the grid. Most functions run
' one parameterised query into a DataTable, take the first row, and fall back to a fixed default
' when there is no row, the value is null, or any exception is raised. ExistePendienteCambio also
' writes DiasLectura1, FechaInicioLectura2 and DiasLectura2, so callers that read those fields
' must call it first and check its result. IVARD1221 and ImpuestoElectricoReducido compare today's
' date with fixed dates and with CalcularFechaFinIE to decide on reduced VAT and electricity tax.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Ionic.Zip
Imports ClosedXML.Excel
Imports WinSCP
Imports System.xml
Imports System.Math
Imports C1.Win.C1TrueDBGrid
Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns FechaTraspaso from the first [abonados historico] row with cambiotd=1 for the
    ''' company. It returns 01/01/1900 when there is no row, the value is null, or the query fails,
    ''' so callers must treat that date as "no changeover date".
    ''' </summary>
    Public Function CalcularFechaTD() As Date
        Try
            CalcularFechaTD = CDate("01/01/1900")


            Dim cmd As New SqlCommand("Select top 1 FechaTraspaso from [abonados historico] where empresa=@Empresa and cambiotd=1  ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)
            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    ' The DBNull check keeps the 01/01/1900 default, because assigning DBNull to a
                    ' Date would throw and the catch would return the same default anyway.
                    If ds.Rows(0)!FechaTraspaso IsNot DBNull.Value Then CalcularFechaTD = ds.Rows(0)!FechaTraspaso
                End If
            End If
            Return CalcularFechaTD


        Catch ex As Exception
            Return CDate("01/01/1900")
        End Try


    End Function

    ''' <summary>
    ''' isnull in the SQL turns a null column into 0, so 0 is returned for a null setting, a missing
    ''' company row or a failed query, and callers cannot tell these cases apart.
    ''' </summary>
    Public Function MensajesFacturacionF1() As Long
        Try
            MensajesFacturacionF1 = 0

            Dim cmd As New SqlCommand("Select isnull(MensajesFacturacionF1,0) as MensajesFacturacionF1 from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    ' The Object value from the row is converted implicitly to Long, so a
                    ' non-numeric column value throws and the catch returns 0.
                    MensajesFacturacionF1 = ds.Rows(0)!MensajesFacturacionF1
                End If
            End If
            Return MensajesFacturacionF1


        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as MensajesFacturacionF1, applied to the CerrarF1 column, with 0 as the result
    ''' on null, no row or error.
    ''' </summary>
    Public Function CerrarF1() As Long

        Try
            CerrarF1 = 0

            Dim cmd As New SqlCommand("Select isnull(CerrarF1,0) as CerrarF1 from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    CerrarF1 = ds.Rows(0)!CerrarF1
                End If
            End If

            Return CerrarF1


        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Reads the CrearLecturaRegularizadora setting, with 0 for null, no row or error.
    ''' </summary>
    Public Function CrearLecturaRegularizadora() As Long

        Try
            CrearLecturaRegularizadora = 0

            Dim cmd As New SqlCommand("Select isnull(CrearLecturaRegularizadora,0) as CrearLecturaRegularizadora from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    CrearLecturaRegularizadora = ds.Rows(0)!CrearLecturaRegularizadora
                End If
            End If

            Return CrearLecturaRegularizadora


        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the ProrratearLecturasCambioTitular setting, with 0 for null, no row or error.
    ''' </summary>
    Public Function ProrratearLecturasCambioTitular() As Long
        Try
            ProrratearLecturasCambioTitular = 0
            Dim cmd As New SqlCommand("Select isnull(ProrratearLecturasCambioTitular,0) as ProrratearLecturasCambioTitular from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    ProrratearLecturasCambioTitular = ds.Rows(0)!ProrratearLecturasCambioTitular
                End If
            End If

            Return ProrratearLecturasCambioTitular


        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the FacturaRectificativaIVAIE setting, with 0 for null, no row or error.
    ''' </summary>
    Public Function FacturaRectificativaIVAIE() As Long
        Try
            FacturaRectificativaIVAIE = 0
            Dim cmd As New SqlCommand("Select isnull(FacturaRectificativaIVAIE,0) as FacturaRectificativaIVAIE from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    FacturaRectificativaIVAIE = ds.Rows(0)!FacturaRectificativaIVAIE
                End If
            End If

            Return FacturaRectificativaIVAIE


        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Finds an active ('Alta') subscriber with Aplimax 'P' whose FechaAltaComer falls between
    ''' FechaDesde and FechaHasta inclusive, matching on the first 20 characters of the CUPS. It
    ''' returns that subscriber's CodAbonado, or 0 when none is found. It splits the period into two
    ''' reading spans only when a row is found, and otherwise leaves those fields as they were.
    ''' </summary>
    Public Function ExistePendienteCambio(ByVal CUPS As String, ByVal FechaDesde As Date, ByVal FechaHasta As Date) As Long
        Try
            ExistePendienteCambio = 0
            Dim cmd As New SqlCommand("Select Abonados.CodAbonado,Abonados.FechaAltaComer from Abonados where empresa=@Empresa and  left(Abonados.cups, 20) =@Cups and condabo='Alta' and isnull(Abonados.Aplimax,'')='P' and Abonados.FechaAltaComer>=@FechaDesde and Abonados.FechaAltaComer<=@FechaHasta ", Datos.db)
            ' Substring(0, 20) throws for a CUPS shorter than 20 characters or for Nothing, and
            ' the catch then returns 0 as if no pending change existed.
            cmd.Parameters.Add("@Cups", SqlDbType.NVarChar).Value = CUPS.Substring(0, 20)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@FechaDesde", SqlDbType.Date).Value = FechaDesde
            cmd.Parameters.Add("@FechaHasta", SqlDbType.Date).Value = FechaHasta

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    ' Example: FechaDesde 01/03, alta 11/03, FechaHasta 31/03 gives DiasLectura1
                    ' 10. With EI True, FechaInicioLectura2 is 10/03, DiasLectura1 becomes 9 and
                    ' DiasLectura2 is 21. Otherwise FechaInicioLectura2 is 11/03 and DiasLectura2
                    ' is 20.
                    DiasLectura1 = DateDiff("d", FechaDesde, ds.Rows(0)!FechaAltaComer)

                    If EI = True Then
                        FechaInicioLectura2 = DateAdd("d", -1, ds.Rows(0)!FechaAltaComer)
                        DiasLectura1 = DiasLectura1 - 1
                    Else
                        FechaInicioLectura2 = ds.Rows(0)!FechaAltaComer
                    End If


                    DiasLectura2 = DateDiff("d", FechaInicioLectura2, FechaHasta)
                    ExistePendienteCambio = ds.Rows(0)!CodAbonado
                End If
            End If
            Return ExistePendienteCambio
        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Sets Cerrado='S' in ControlClientesDFacturas for every selected grid row, keyed on company,
    ''' file name, import date and CUPS.
    ''' </summary>
    Private Sub BtnCerrar_Click(sender As Object, e As EventArgs) Handles BtnCerrar.Click
        Try


            If gridDatos.SelectedRows.Count = 0 Then
                MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
                Exit Sub
            End If

            If MessageBox.Show("¿Desea cerrar los Ficheros Seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                ' Each selected entry is used as a row index into the grid's bound table, and one
                ' UPDATE runs per row with no transaction. An exception stops the loop, so rows
                ' already updated stay closed and the error message is shown.
                For i = 0 To gridDatos.SelectedRows.Count - 1
                    Dim cmd As New SqlCommand("UPDATE ControlClientesDFacturas SET Cerrado='S' where Empresa=@empresa and NombreFichero = @NombreFichero and FechaImportacion=@FechaImportacion and cups=@cups ", Datos.db)
                    cmd.Parameters.Add("@NombreFichero", SqlDbType.NVarChar).Value = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("Nombre Fichero")
                    cmd.Parameters.Add("@Cups", SqlDbType.NVarChar).Value = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("Cups")
                    ' The import date is sent as NVarChar, so the server converts it to compare
                    ' with the FechaImportacion column.
                    cmd.Parameters.Add("@FechaImportacion", SqlDbType.NVarChar).Value = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("Fecha Importacion")
                    cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    ' Evaluated as (State = Open) = False, this opens the connection only when it
                    ' is not already open. The connection is then left open.
                    If Datos.db.State = ConnectionState.Open = False Then Datos.db.Open()
                    cmd.ExecuteNonQuery()
                Next
                MessageBox.Show("Datos cerrados", "Welnerio")

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns a reduced VAT rate: 10, 5, or 0 for no reduction. A rate is given only when today is
    ''' on or after 26/06/2021, the subscriber's pckw_ab is at most 10, the company VAT class is
    ''' missing, blank or "IV", and last month's average MDI price is above 45.
    ''' </summary>
    Private Function IVARD1221(ByVal FechaFactura As Date, ByVal FechaLectura As Date, ByVal dtAbo As DataTable) As Long
        Try
            IVARD1221 = 0
            Dim FechaDesdeRD2022 As Date = CDate("26/06/2021")
            Dim FechaHasta As Date = CDate("30/06/2022")
            ' Formatting Now and parsing it back removes the time of day, so the date checks
            ' compare whole days.
            Dim FechaHoy As Date = CDate(Format(Now, "dd/MM/yyyy"))
            If FechaHoy < FechaDesdeRD2022 Then Exit Function
            ' dtAbo must have at least one row. An empty table throws here and the catch returns
            ' 0.
            If dtAbo(0)!pckw_ab > 10 Then Exit Function

            Dim cmd As New SqlCommand("Select isnull(tipoiva,'') as Tipoiva from tablaivaemp where [iva-emp]=@Empresa and [iva-cla]=@TipoIva", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.AddWithValue("@TipoIva", dtAbo(0)!TipoIva)
            Dim da As New SqlDataAdapter(cmd)
            Dim cb As New SqlCommandBuilder(da)
            Dim ds As New DataTable
            da.Fill(ds)


            ' Only a non-blank class that differs from "IV" after trimming ends the check. No row
            ' or a blank tipoiva lets the check continue.
            If ds.Rows.Count = 0 Then
            Else
                If ds.Rows(0)!Tipoiva <> "" Then
                    If Trim(ds.Rows(0)!TipoIva) <> "IV" Then
                        Exit Function
                    End If
                End If

            End If

            ' The month before the reading date chooses the price month. For example, FechaLectura
            ' 15/03/2022 selects February 2022, so the divisor is 672.
            Dim FechaIni As Date = FechaLectura.AddMonths(-1)
            ' Sums the 25 hourly columns for the month and divides by the month's hour count, for
            ' example 31 × 24 = 744. February uses 672, or 696 in a leap year. No row for that month leaves the
            ' result at 0.
            cmd = New SqlCommand("Select sum(isnull(hora1,0)+isnull(hora2,0)+isnull(hora3,0)+isnull(hora4,0)+isnull(hora5,0)+isnull(hora6,0)+isnull(hora7,0)+isnull(hora8,0)+isnull(hora9,0)+isnull(hora10,0)+isnull(hora11,0)+isnull(hora12,0)+isnull(hora13,0)+isnull(hora14,0)+isnull(hora15,0)+isnull(hora16,0)+isnull(hora17,0)+isnull(hora18,0)+isnull(hora19,0)+isnull(hora20,0)+isnull(hora21,0)+isnull(hora22,0)+isnull(hora23,0)+isnull(hora24,0)+isnull(hora25,0)) / case month(fecha) when 1 then 744 when 2 then case when year(fecha) % 4 = 0 and (year(fecha) % 100 <> 0 or year(fecha) % 400 = 0) then 696 else 672 end when 3 then 744 when 4 then 720 when 5 then 744 when 6 then 720 when 7 then 744 when 8 then 744 when 9 then 720 when 10 then 744 when 11 then 720 when 12 then 744 else 720 end as PrecioMedio From poolpreciosree where empresa=@Empresa and concepto='MDI' and month(fecha)=@Mes and year(fecha)=@Anio and month(fecha)=@Mes group by month(fecha),year(fecha)", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = Month(FechaIni)
            cmd.Parameters.Add("@Anio", SqlDbType.Int).Value = Year(FechaIni)
            da = New SqlDataAdapter(cmd)
            cb = New SqlCommandBuilder(da)
            ds = New DataTable
            da.Fill(ds)

            If ds.Rows.Count = 0 Then
            Else
                ' The test is strictly greater than 45, so an average of exactly 45 gives 0. No
                ' price row for that month also leaves 0.
                If ds.Rows(0)!PrecioMedio > 45 Then
                    ' Example: an average of 60 gives 10 when today is 30/06/2022, and gives 5
                    ' from 01/07/2022 onward.
                    If FechaHoy <= FechaHasta Then
                        IVARD1221 = 10
                    Else
                        IVARD1221 = 5
                    End If
                End If
            End If


        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' True only when today lies between 16/09/2021 and the company's end date from
    ''' CalcularFechaFinIE, both days included. Any error gives False.
    ''' </summary>
    Private Function ImpuestoElectricoReducido(ByVal FechaFactura As Date, ByVal dtAbo As DataTable) As Boolean
        Try
            ImpuestoElectricoReducido = False
            Dim FechaDesde1921 As Date = CDate("16/09/2021")
            Dim FechaHastaIE2022 As Date = CalcularFechaFinIE()
            Dim FechaHoy As Date = CDate(Format(Now, "dd/MM/yyyy"))
            If FechaHoy < FechaDesde1921 Or FechaHoy > FechaHastaIE2022 Then Exit Function
            ImpuestoElectricoReducido = True

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The 31/12/2021 default is assigned before the Try block, so it is still returned when the
    ''' query fails or FechaHastaReduccionIE is null. Errors are swallowed without a message.
    ''' </summary>
    Public Function CalcularFechaFinIE() As Date
        CalcularFechaFinIE = CDate("31/12/2021")
        Try

            Dim cmd As New SqlCommand("Select FechaHastaReduccionIE from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    If ds.Rows(0)!FechaHastaReduccionIE IsNot DBNull.Value Then CalcularFechaFinIE = ds.Rows(0)!FechaHastaReduccionIE
                End If
            End If



        Catch ex As Exception

        End Try
        Return CalcularFechaFinIE
    End Function
    ''' <summary>
    ''' Reads the F1Recaptado setting, with 0 for null, no row or error.
    ''' </summary>
    Public Function F1Recaptado() As Long
        Try
            F1Recaptado = 0

            Dim cmd As New SqlCommand("Select isnull(F1Recaptado,0) as F1Recaptado from empresa where codigoempresa=@Empresa   ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da As New SqlDataAdapter(cmd)
            Dim ds As New DataTable
            da.Fill(ds)


            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    F1Recaptado = ds.Rows(0)!F1Recaptado
                End If
            End If
            Return F1Recaptado


        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Gives True only when the column value equals 1. A null, any other value, no company row or
    ''' an error leaves the False default, which the function returns through its own name because
    ''' it has no Return statement.
    ''' </summary>
    Public Function MensajeGlobalFacturaF1Existente() As Boolean
        Try
            MensajeGlobalFacturaF1Existente = False

            Dim cmd As New SqlCommand("Select MensajeGlobalFacturaF1Existente from Empresa where codigoempresa=@Empresa  ", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim da = New SqlDataAdapter(cmd)
            Dim ds = New DataTable
            da.Fill(ds)

            If ds.Rows.Count <> 0 Then
                If ds.Rows.Count <> 0 Then
                    If ds.Rows(0)!MensajeGlobalFacturaF1Existente IsNot DBNull.Value Then
                        If ds.Rows(0)!MensajeGlobalFacturaF1Existente = 1 Then MensajeGlobalFacturaF1Existente = True
                    End If
                End If
            End If


        Catch ex As Exception

        End Try


    End Function

End Class
