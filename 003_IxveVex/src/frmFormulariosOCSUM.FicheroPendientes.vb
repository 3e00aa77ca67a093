' Builds an XML message that counts supply-change requests of processes C1, C2, A3 and E1 still
' awaiting a reply at the period end held in fechaFin, and writes it under the FicherosOCSUM
' folder. CrearFicheroPendientes fills a per-user work table in two passes, aggregates it with a
' grouped query, copies each result row into an IxveVex.MensajeSolicitudesRealizadas object, and
' serializes that object with XmlSerializer. It relies on form state set elsewhere: the db
' connection, CodigoEmpresa, CodigoUsuario, fechaFin, CampoProvincia and Entidad.
' eliminarEtiquetasVacias post-processes such a file as plain text, and getCodTarifa turns tariff
' names into short codes. Errors are shown in message boxes and never rethrown.
Imports System.Xml.Serialization
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel
Imports WinSCP
Imports System.Net.Mail
Imports ICSharpCode.SharpZipLib.Zip
Imports ZipConstants = ICSharpCode.SharpZipLib.Zip.ZipConstants
Imports Ionic.Zip


Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    Sub eliminarEtiquetasVacias(ByVal fichero As String)
        Try
            ' The whole file is read into one string, so the rewrite works on text and never
            ' parses the XML; the reader is closed before the writer reopens the same path.
            Dim sr As New StreamReader(fichero)
            Dim txt As String = sr.ReadToEnd
            ' These three replacements must run in this order. The second also hits the
            ' XMLSchema-instance URI, because that URI starts with the same text, and the third
            ' puts it back. The net result is that xmlns:xsd pointing at the XMLSchema URI becomes
            ' xsi:noNamespaceSchemaLocation pointing at the schema file name, while xmlns:xsi is
            ' left intact.
            txt = txt.Replace("xmlns:xsd=", "xsi:noNamespaceSchemaLocation=")
            txt = txt.Replace("http://www.w3.org/2001/XMLSchema", "SolicitudesRealizadas_v1.0.xsd")
            txt = txt.Replace("SolicitudesRealizadas_v1.0.xsd-instance", "http://www.w3.org/2001/XMLSchema-instance")

            ' Only exact self-closing forms with one space before "/>" are removed; any other
            ' spelling of an empty element stays in the file.
            txt = txt.Replace("<DetallePendientesRespuesta />", "")
            txt = txt.Replace("<DetalleAceptadas />", "")
            txt = txt.Replace("<DetalleRechazadas />", "")
            txt = txt.Replace("<DetallePdteActivacion />", "")
            txt = txt.Replace("<DetalleActivadas />", "")

            ' Only the opening and closing wrapper tags are removed, not their content, so each
            ' wrapper's child elements move up one level into the enclosing element. A tag
            ' carrying attributes or namespace prefixes would not match and would be kept.
            txt = txt.Replace("<MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta>", "")
            txt = txt.Replace("</MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta>", "")
            txt = txt.Replace("<MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas>", "")
            txt = txt.Replace("</MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas>", "")
            txt = txt.Replace("<MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas>", "")
            txt = txt.Replace("</MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas>", "")
            txt = txt.Replace("<MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion>", "")
            txt = txt.Replace("</MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion>", "")
            txt = txt.Replace("<MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas>", "")
            txt = txt.Replace("</MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas>", "")

            sr.Close()
            ' Passing False to OpenTextFileWriter truncates the file, so the rewritten text
            ' replaces the old content instead of being appended.
            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fichero, False)
            sw.Flush()
            sw.Write(txt)
            End Using
        Catch ex As Exception
            ' The failure is only shown to the user; the caller gets no signal, and the file keeps
            ' its old content if the error happened before writing.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Function getCodTarifa(ByVal tarifa As String) As String
        Dim Cod As String
        Try
            ' Every "A", "." and space is stripped before matching, so "2.0TD" becomes "20TD" and
            ' gives "E1", "2.1DHA" becomes "21DH" and gives "2T", and "3.0A" becomes "30" and
            ' gives "3". The stripping is case-sensitive, so a lowercase "a" stays and that name
            ' falls to Case Else.
            Select Case tarifa.Replace("A", "").Replace(".", "").Replace(" ", "")
                Case "20"
                    Cod = "1"
                Case "21"
                    Cod = "1T"
                Case "20DH"
                    Cod = "2"
                Case "20DHS"
                    Cod = "2S"
                Case "21DH"
                    Cod = "2T"
                Case "21DHS"
                    Cod = "2V"
                Case "30"
                    Cod = "3"
                Case "31"
                    Cod = "4"
                Case "61"
                    Cod = "5"
                Case "61B"
                    Cod = "5T"
                Case "62"
                    Cod = "6"
                Case "63"
                    Cod = "7"
                Case "64"
                    Cod = "8"
                Case "65"
                    Cod = "9"
                Case "20TD"
                    Cod = "E1"
                Case "30TD"
                    Cod = "E2"
                Case "30TDVE"
                    Cod = "E3"
                Case "61TD"
                    Cod = "E4"
                Case "61TDVE"
                    Cod = "E5"
                Case "62TD"
                    Cod = "E6"
                Case "63TD"
                    Cod = "E7"
                Case "64TD"
                    Cod = "E8"
                ' Any name not listed, including an empty one, maps to an empty code.
                Case Else
                    Cod = ""
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Cod = ""
        End Try
        Return Cod
    End Function

    ''' <summary>
    ''' Works in three SQL steps on a work table, then builds and saves the message. If no rows
    ''' result, no file is written.
    ''' </summary>
    Sub CrearFicheroPendientes()
        Dim ficheroXML As String
        Try
            ' The table name combines the trimmed company and user codes, so each company-user
            ' pair gets its own table. Those codes must form a valid table name, because the name
            ' is spliced unquoted into every statement below.
            Dim TableBorr As String = "TmpPendientes" + Trim(CodigoEmpresa) + Trim(CodigoUsuario)
            Dim cmd4 As New SqlClient.SqlCommand("Drop table " + TableBorr & "", db)
            cmd4.CommandTimeout = 0
            ' The drop fails when the table does not exist yet, for example on a first run, and
            ' that error is swallowed on purpose so the SELECT INTO below can recreate the table.
            Try
                cmd4.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            ' The parameters are added only after the drop, whose text uses none. The same command
            ' object is then reused, so these two parameters serve both the SELECT INTO and the
            ' INSERT.
            cmd4.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            cmd4.Parameters.AddWithValue("@fechaFin", fechaFin)

            ' SELECT INTO creates the table from requests that have no matching FicherosXMLControl
            ' row. Their FechaAcepta is today's date as dd/MM/yyyy text, like the rows added below.
            cmd4.CommandText = "Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version],'" + DateAndTime.Now.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) + "' as FechaAcepta into " + TableBorr & " from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " _
                               & " LEFT JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" _
                               & " where FicherosXMLControl.Empresa is null and FicherosXMLControlSolicitud.empresa=@empresa" _
                               & " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" _
                               & " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" _
                               & " and FicherosXMLControlSolicitud.FechaSolicitud <= @fechaFin"
            ' The first pass takes requests with no reply row, matched on company, process,
            ' request code, first 20 CUPS characters and version. For A3, a request dated inside
            ' the customer's supply suspension is left out. A request with no Abonados match has a
            ' null suspension and is kept. The tariff comes from the [abonados historico] row when
            ' one exists with cambiotd=1 and a transfer date after the request, otherwise from
            ' Abonados.
            cmd4.ExecuteNonQuery()

            ' The second pass adds requests that do have a reply row with step '02', but whose
            ' FechaAceptacion value falls after fechaFin, so they were still unanswered at the
            ' period end. The value is read with characters 1-4 as year, 6-7 as month and 9-10 as
            ' day, rebuilt as dd/MM/yyyy. The convert to datetime therefore needs the session date
            ' format to read the day first.
            cmd4.CommandText = "insert into " + TableBorr & " Select ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso , ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version],max(substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) as FechaAcepta from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " _
                               & " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version " _
                               & " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" _
                               & " where FicherosXMLControlSolicitud.empresa=@empresa" _
                               & " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" _
                               & " and FicherosXMLControlSolicitud.FechaSolicitud <= @fechaFin" _
                               & " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" _
                               & " and FicherosXMLControl.CodigoPaso='02' and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) > @fechaFin" & " and FicherosXMLDatos.Descripcion='FechaAceptacion' group by ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso , ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] "

            ' The two passes never overlap: the first demands no reply row and the second an
            ' inner-joined one. The GROUP BY with MAX leaves one row per request even when several
            ' FechaAceptacion rows match.
            cmd4.ExecuteNonQuery()


            ' Power bands from pckw_ab are: up to 15 gives 5, up to 50 gives 4, up to 450 gives 3,
            ' up to 10000 gives 2, otherwise 1. A null power counts as 0, so it gives 5, and 30 kW
            ' gives 4. The delay band is 1 up to 5 days, 2 up to 15 days, otherwise 3. The GROUP
            ' BY repeats every SELECT expression word for word, so any change must be made in both
            ' places. Each request counts once, however many reply rows the joins bring with it.
            Dim cmd As New SqlClient.SqlCommand("Select " + CampoProvincia + " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," + TableBorr & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," + TableBorr & ".FechaAcepta) <= 15 then 2 else 3 end ) end) as Retraso from " + TableBorr & " inner join FicherosXMLControlSolicitud on " + TableBorr & ".empresa=FicherosXMLControlSolicitud.empresa and " + TableBorr & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " + TableBorr & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " + TableBorr & ".codigoproceso=FicherosXMLControlSolicitud.CodigoProceso and " + TableBorr & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " + TableBorr & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " + TableBorr & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " + TableBorr & ".codigocups=FicherosXMLControlSolicitud.codigocups and " + TableBorr & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " + TableBorr & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " _
                               & " LEFT JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" _
                               & " group by " + CampoProvincia + ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," + TableBorr & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," + TableBorr & ".FechaAcepta) <= 15 then 2 else 3 end ) end) " & "", db)
            ' FechaAcepta is a text column, so DATEDIFF converts it implicitly, again as
            ' dd/MM/yyyy. The delay is measured to today for unanswered requests, and to the
            ' acceptance date for late ones. For example, 20 days gives band 3 and 4 days gives
            ' band 1. C1 and C2 both fold into process class 'C'.
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)

            ' An empty result ends the run without writing a file; the work table stays until the
            ' next run drops it.
            If dt.Rows.Count = 0 Then
                MsgBox("No hay Pendientes de Respuesta")
                Exit Sub
            End If

            ' The header marks the agent type C and market type E. Its agent code is the form's
            ' Entidad, and it is the same value used in the file name.
            Dim Solicitudes As New IxveVex.MensajeSolicitudesRealizadas
            Solicitudes.Cabecera = New IxveVex.MensajeSolicitudesRealizadasCabecera
            Solicitudes.Cabecera.TipoAgente = IxveVex.MensajeSolicitudesRealizadasCabeceraTipoAgente.C
            Solicitudes.Cabecera.CodigoAgente = Me.Entidad
            ' fechaFin is parsed with the current culture and reduced to year and month. For
            ' example, any day in March of a year gives that year followed by "03".
            Solicitudes.Cabecera.Periodo = Date.Parse(fechaFin).ToString("yyyyMM")
            Solicitudes.Cabecera.TipoMercado = IxveVex.MensajeSolicitudesRealizadasCabeceraTipoMercado.E

            Solicitudes.SolicitudesRealizadas = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes)
            ' Each grouped row becomes its own item. Rows that share province, companies and
            ' tariff but differ in delay band therefore produce separate items.
            For Each r As DataRow In dt.Rows
                Dim item As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes
                If Not IsDBNull(r("ProvinciaSum")) Then
                    ' A numeric province code is zero-padded to five digits, so 8 becomes "00008";
                    ' a missing province becomes "00000".
                    item.Provincia = Format(r("ProvinciaSum"), "00000")
                Else
                    item.Provincia = "00000"
                End If
                item.Distribuidor = r("Entidad").ToString
                item.Comer_entrante = r("EmpresaEmisora").ToString
                ' The outgoing retailer is always written as "0" for every item.
                item.Comer_saliente = "0"
                ' The process class chooses the change type: A3 gives C4, E1 gives C6, and the 'C'
                ' class, which covers C1 and C2, gives C3.
                If r("CodigoProceso").ToString = "A3" Then
                    item.TipoCambio = "C4"
                ElseIf r("CodigoProceso").ToString = "E1" Then
                    item.TipoCambio = "C6"
                Else
                    item.TipoCambio = "C3"
                End If
                item.TipoPunto = r("TipoCliente").ToString
                ' A null TarifaXML, when no tariff row joined, turns into an empty string through
                ' ToString.
                item.TarifaATR = r("TarifaXML").ToString

                Dim Pdtes As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta
                ' The numeric delay band becomes a two-digit code: band 1 gives "00", band 2 gives
                ' "05", and band 3 or any other value gives "15".
                If r("Retraso") = 1 Then
                    Pdtes.TipoRetraso = "00"
                ElseIf r("Retraso") = 2 Then
                    Pdtes.TipoRetraso = "05"
                Else
                    Pdtes.TipoRetraso = "15"
                End If
                ' The count is the distinct-request total from the grouped query, written as text.
                Pdtes.NumSolicitudesPendientes = r("TotalSolicitudes").ToString
                ' Each item gets a new list holding exactly one pending-response detail.
                item.DetallePendientesRespuesta = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
                item.DetallePendientesRespuesta.Add(Pdtes)

                Solicitudes.SolicitudesRealizadas.Add(item)
            Next

            'Grabamos el fichero
            Dim xmlSerializer As XmlSerializer
            ' The name joins "SI_", the entity, "_E_", the yyyyMM period and
            ' "_PendientesRespuesta". For example, entity X and period 202401 give
            ' SI_X_E_202401_PendientesRespuesta.xml.
            Dim ficheroXML1 As String = "SI_" + Entidad + "_E_" + Date.Parse(fechaFin).ToString("yyyyMM") + "_PendientesRespuesta"
            ficheroXML = AppPath(True) + "FicherosOCSUM\" + ficheroXML1 + ".xml"
            ' The StreamWriter overwrites any file of the same name. The FicherosOCSUM folder must
            ' already exist, or the constructor throws and the error reaches the handler below.
            Using myWriter1 As StreamWriter = New StreamWriter(ficheroXML)
            xmlSerializer = New XmlSerializer(Solicitudes.GetType)

            xmlSerializer.Serialize(myWriter1, Solicitudes)
            End Using

        Catch ex As Exception
            ' Any failure, including a SQL error in either pass, ends the run with only a message.
            ' The work table may then remain until the next run drops it.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
