' Builds the subscriber and transformer-centre change files for the GIS side and uploads them by
' SFTP, alongside the grid, search and export handlers of this form. Pending work is read from
' GISMovimientos: rows for the current company with a null fecha, where Elemento 'PS' marks
' subscribers and 'CT' marks centres. Each movement's Identificador is used to look up one record,
' Proceso goes into its type column, and the rows are cleaned and written as CSV under
' AppPath(False). enviarFichero then uploads that same local file name to files/<company>/in/ on
' the server, so generating and sending must share the file name. Both generator functions and the
' sender return "OK" on success and something else on failure, and callers branch on that text.
Imports System.Data.SqlClient
Imports System.IO
Imports WinSCP
Imports System.Text

Partial Public Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When checked, rebuilds the grid selection so it holds every row index from 0 to RowCount -
    ''' 1. When unchecked, it empties the selection.
    ''' </summary>
    Private Sub chkSeleccionarTodos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSeleccionarTodos.CheckedChanged
        Try
            If chkSeleccionarTodos.Checked Then
                ' With no bound source there is nothing to select, and the Rows access below would
                ' fail on Nothing.
                If gridDatos.DataSource Is Nothing Then Exit Sub
                If gridDatos.DataSource.Rows.Count > 0 Then
                    ' Clearing first means rows that were already selected are not added a second
                    ' time.
                    gridDatos.SelectedRows.Clear()
                    For i = 0 To gridDatos.RowCount - 1
                        gridDatos.SelectedRows.Add(i)
                    Next
                End If
            Else
                gridDatos.SelectedRows.Clear()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the marked-subscribers grid to a new .xlsx file through ExcelDataTable, but only if
    ''' the grid has rows and the user confirms.
    ''' </summary>
    Private Sub btnExcelAbonados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelAbonados.Click
        Try
            If gridMarcados.DataSource Is Nothing Then Exit Sub
            If gridMarcados.DataSource.rows.count = 0 Then Exit Sub
            If MessageBox.Show("¿Desea exportar la tabla a Excel?", "Welnerio", Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub

            If Not Directory.Exists(AppPath(True) & "ExportacionesExcel\") Then
                Directory.CreateDirectory(AppPath(True) & "ExportacionesExcel\")
            End If

            ' The name is "tmp" followed by the current time as yyyyMMdd_HHmmss, so two exports in
            ' the same second get the same path.
            Dim fichero As String = AppPath(True) & "ExportacionesExcel\tmp" & Format(DateTime.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx"
            ExcelDataTable(gridMarcados.DataSource, fichero, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the GIS company name and that subscribers are marked, then asks for confirmation,
    ''' generates the CSV, uploads it and logs the outcome against the marked grid's rows. The CSV
    ''' content comes from GISMovimientos, not from the grid; the grid only gates the send and is
    ''' handed to the log.
    ''' </summary>
    Private Sub btnEnviarAbonados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnviarAbonados.Click
        Try

            ' nombreGIS becomes a folder in the remote path built by enviarFichero, so an empty
            ' value is refused before any work is done.
            If nombreGIS = "" Then
                MessageBox.Show("Es necesario indicar el nombre de empresa de GIS", "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            If gridMarcados.DataSource Is Nothing Then
                MessageBox.Show("No hay ningún Abonado marcado para sincronización", "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            If gridMarcados.DataSource.rows.count = 0 Then
                MessageBox.Show("No hay ningún Abonado marcado para sincronización", "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            If MessageBox.Show("¿Desea enviar ahora la información de Abonados a GIS?", "Welnerio", Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub

            ' The helpers show their own error boxes, so here failures are only logged. For
            ' example, when nothing qualifies, the log text becomes "Error generando los datos -
            ' Sin modificaciones".
            Dim resultado As String = generarCambiosAbonados()
            If resultado = "OK" Then
                ' The file name must match the one generarCambiosAbonados writes, because
                ' enviarFichero rebuilds the local path from it.
                Dim enviado As String = enviarFichero("puntos_suministros.csv", nombreGIS)
                If enviado = "OK" Then
                    MessageBox.Show("Se ha enviado la información correctamente. Los cambios pueden tardar unos minutos en aplicarse", "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    GuardarLogAbonados(gridMarcados.DataSource, "OK")
                Else
                    GuardarLogAbonados(gridMarcados.DataSource, "Error enviado la información - " & enviado)
                End If
            Else
                GuardarLogAbonados(gridMarcados.DataSource, "Error generando los datos - " & resultado)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms with the user and then deletes the company's subscriber movements with a null
    ''' fecha. That is the same set generarCambiosAbonados reads, so after this no subscriber file
    ''' can be generated until new movements exist.
    ''' </summary>
    Private Sub btnDesmarcarTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDesmarcarTodos.Click
        Try
            If MessageBox.Show("¿Desea vaciar el listado de Abonados a Sincronizar?", "Welnerio", Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' The check comes after the confirmation, so with an unbound grid the user is still
            ' asked and then nothing happens.
            If gridMarcados.DataSource Is Nothing Then Exit Sub
            Dim sqlBorrar As New SqlCommand
            sqlBorrar.Connection = db
            sqlBorrar.CommandText = "Delete from GISMovimientos where empresa = @empresa and fecha is null and Elemento = 'PS'"
            sqlBorrar.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            sqlBorrar.ExecuteNonQuery()

            ' Unbinds the grid and resets the counter text to match the emptied table. It then
            ' calls the search handler directly with Nothing as its event args.
            gridMarcados.SetDataBinding(Nothing, "", True)
            lblResultadosMarcados.Text = "0 Resultados"
            btnBuscarAbonados_Click(Me, Nothing)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "OK" after writing puntos_suministros.csv, "Sin modificaciones" when no movement
    ''' yields a subscriber row, or the exception message on failure. Each pending 'PS' movement
    ''' costs one query, and all results are appended into one DataTable. The first Fill creates its
    ''' columns, and later Fills add rows to them.
    ''' </summary>
    Private Function generarCambiosAbonados() As String
        Try
            Dim tablaLeidos As New DataTable
            Dim sqllectura As New SqlCommand("select * from GISMovimientos where empresa = @empresa and elemento = 'PS' and fecha is null", db)
            sqllectura.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim adap As New SqlDataAdapter
            ' A CommandTimeout of 0 removes the time limit, so a slow query blocks the UI thread
            ' rather than failing.
            sqllectura.CommandTimeout = 0
            adap.SelectCommand = sqllectura
            adap.Fill(tablaLeidos)
            Dim tablaAbonados As New DataTable
            For Each row As DataRow In tablaLeidos.Rows
                Dim stranx As String = "round(a.longitud,0) as X, round(a.latitud,0) as Y"
                ' The literal '' and null columns reserve slots in the table's schema: TIPO is
                ' filled from the movement below, and the others go out as they are. The case
                ' expression maps bajatension 'Si' to Baja, 'No' to Alta and anything else,
                ' including null, to an empty string. The isnull wrappers turn a missing
                ' coordinate into 0, which the checks below then blank out.
                Dim sqlabonado As New SqlCommand("select distinct '' as TIPO, round(isnull(a.longitud,0),0) as X, round(isnull(a.latitud,0),0) as Y" & _
                ",a.codabonado as CODIGO_CLIENTE, a.cups as CUP, a.nombretitular as NOMBRE_TITULAR, d.nombrecalle as CALLE, a.numdomicilio as NUMERO," & _
                "a.extnumerodomici1 as EXTENSION, a.ampextension1 as ACLARADOR, a.distripostal as CODIGO_POSTAL, ciu.[texto-ciudad] as CIUDAD, " & _
                " t.Descripcion as TARIFA_CONTRATADA, CONVERT(NVARCHAR,a.pot1) as POTENCIA_CONTRATADA_P1, CONVERT(NVARCHAR,a.pot2) as POTENCIA_CONTRATADA_P2, CONVERT(NVARCHAR,a.pot3) as POTENCIA_CONTRATADA_P3," & _
                " null as POTENCIA_CONSUMIDA_ANUAL,ten.DESCRIPCION as TIPO_TENSION, con.fases as FASES, icp.numero as ICP,'' as CENTRO_TRANSFORMACION, a.transformador as TRANSFORMADOR," & _
                "a.cuadro as CUADRO, a.salida as SALIDA, null as CIRCUITO,case isnull(a.bajatension,'') when 'Si' then 'Baja' when 'No' then 'Alta' else '' end as ALTA_BAJA_TENSION," & _
                "con.numero as NUMERO_CONTADOR,MARCAS.Descripcion as MARCA, " & _
                " con.tipo as TIPO_CONTADOR,con.amperios as AMPERIOS,ten.Descripcion as VOLTIOS,con.fechainstalacion as FECHA_INSTALACION, con.verifi as FECHA_REVISION," & _
                " prop.Descripcion as PROPIEDAD, " & _
                "  case con.AD when 'A' then 'ANALOGICO' else 'DIGITAL' end as ANALOGICO_DIGITAL, " & _
                "sit.Descripcion as SITUACION,con.lectoroptico as LECTOR_OPTICO, con.TipoLectura as TIPO_LECTURA " & _
                " from abonados a " & _
                " left join domicilios d on a.domicilio = d.codigo and d.ciudad = a.ciudad " & _
                " left join ciudadessuministros ciu on a.ciudad = ciu.codigo " & _
                " left join EstructuraTarifasPeajes t on a.tarifapeaje = t.Tarifa " & _
                " left join TENSIONSUMINISTRO ten on a.empresa = ten.empresa and a.tension = ten.CODIGO " & _
                " left join contadores con on a.codabonado = con.abonado and con.tipoaparato = 1 and con.claseaparato = 1 " & _
                " left join contadores icp on a.codabonado = icp.abonado and icp.tipoaparato = 1 and (icp.claseaparato = 4 or icp.claseaparato = 5) " & _
                " left join situacioncontadores as sit on con.empresa = sit.empresa and con.situacion = sit.codigo " & _
                " left join MARCAS on con.empresa = MARCAS.Empresa and con.marca = MARCAS.Codigo " & _
                " left join PROPIEDADES prop on con.empresa = prop.Empresa and con.propiedad = prop.Codigo " & _
                " where (a.empresa = @empresa And a.codabonado = @abonado) " & _
                " order by codabonado", db)
                sqlabonado.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                sqlabonado.Parameters.Add("@abonado", SqlDbType.Int).Value = row("Identificador").ToString()
                Dim adap2 As New SqlDataAdapter
                sqlabonado.CommandTimeout = 0
                adap2.SelectCommand = sqlabonado
                ' Fill appends rows. If the count is unchanged, the code matched no subscriber,
                ' and the movement is skipped so the code below never edits a row from an earlier
                ' movement.
                Dim filasAntes As Integer = tablaAbonados.Rows.Count
                adap2.Fill(tablaAbonados)
                If tablaAbonados.Rows.Count = filasAntes Then Continue For
                ' The edits below all target the last row of the table, which this iteration's
                ' Fill has just appended. A zero in either coordinate clears both: X "0" with Y
                ' "4512345" becomes null, null.
                If tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("X").ToString.Trim() = "0" Then
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("X") = DBNull.Value
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("Y") = DBNull.Value
                End If
                If tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("Y").ToString.Trim() = "0" Then
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("X") = DBNull.Value
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("Y") = DBNull.Value
                End If
                ' The movement's Proceso value becomes the row's TIPO, replacing the empty
                ' placeholder from the query.
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("TIPO") = row("Proceso").ToString()

                ' Single quotes are stripped from the free-text columns, so "A'B" is written as
                ' "AB".
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("NOMBRE_TITULAR") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("NOMBRE_TITULAR").ToString.Replace("'", "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("CALLE") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("CALLE").ToString.Replace("'", "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("EXTENSION") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("EXTENSION").ToString.Replace("'", "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("ACLARADOR") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("ACLARADOR").ToString.Replace("'", "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("CIUDAD") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("CIUDAD").ToString.Replace("'", "")
                ' The power values arrive as text from CONVERT. A decimal comma becomes a period
                ' ("3,45" becomes "3.45"), and an exact "0" becomes an empty string.
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P1") = IIf(tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P1").ToString.Replace(",", ".") <> "0", tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P1").ToString.Replace(",", "."), "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P2") = IIf(tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P2").ToString.Replace(",", ".") <> "0", tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P2").ToString.Replace(",", "."), "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P3") = IIf(tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P3").ToString.Replace(",", ".") <> "0", tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("POTENCIA_CONTRATADA_P3").ToString.Replace(",", "."), "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("MARCA") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("MARCA").ToString.Replace("'", "")
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("TIPO_CONTADOR") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("TIPO_CONTADOR").ToString.Replace("'", "")

                ' SITUACION is cut to its first 6 characters, so "ABCDEFGH" becomes "ABCDEF", and
                ' shorter values are kept as they are.
                If tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("SITUACION").ToString.Length > 6 Then
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("SITUACION") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("SITUACION").ToString.Substring(0, 6)
                End If
                Dim Resultadodouble As Double
                ' ICP keeps only numeric values up to 99. "40" stays, while "100" or "A1" becomes
                ' empty.
                If Not Double.TryParse(tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("ICP").ToString, Resultadodouble) Then
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("ICP") = ""
                Else
                    If Resultadodouble > 99 Then
                        tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("ICP") = ""
                    End If
                End If

                Dim ResultadoDate As DateTime
                ' Dates are reparsed with the current culture's rules. An unparsable installation
                ' date becomes null, while an unparsable revision date becomes an empty string.
                If DateTime.TryParse(tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("FECHA_INSTALACION").ToString, ResultadoDate) Then
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("FECHA_INSTALACION") = ResultadoDate
                Else
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("FECHA_INSTALACION") = DBNull.Value
                End If
                If DateTime.TryParse(tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("FECHA_REVISION").ToString, ResultadoDate) Then
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("FECHA_REVISION") = ResultadoDate
                Else
                    tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("FECHA_REVISION") = ""
                End If
                tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("PROPIEDAD") = tablaAbonados.Rows(tablaAbonados.Rows.Count - 1).Item("PROPIEDAD").ToString.Replace("'", "")

            Next
            ' Reached when there were no pending movements or none matched a subscriber. In that
            ' case no file is written, and any earlier CSV on disk is left in place.
            If tablaAbonados.Rows.Count = 0 Then
                Return "Sin modificaciones"
            End If
            Dim fichero As String = AppPath(False) & "\puntos_suministros.csv"
            ' The file is overwritten (append is False). With ASCII encoding, characters such as ñ
            ' or accented letters are written as '?'.
            Using file As StreamWriter = New StreamWriter(fichero, False, Encoding.ASCII)
                Rfc4180Writerr.WriteDataTable(tablaAbonados, file, True)
            End Using
            Return "OK"
        Catch ex As Exception
            ' The error is shown here and also returned, so callers can log it without showing it
            ' again.
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Builds centros_trans.csv from pending 'CT' movements, using the same return contract and
    ''' append-then-adjust loop as the subscriber version: one centres query per movement, then
    ''' edits to the row just added.
    ''' </summary>
    Private Function generarCambiosCentro() As String
        Try
            'centros_trans.csv
            Dim tablaLeidos As New DataTable
            Dim sqllectura As New SqlCommand("select * from GISMovimientos where empresa = @empresa and elemento = 'CT' and fecha is null", db)
            sqllectura.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim adap As New SqlDataAdapter
            sqllectura.CommandTimeout = 0
            adap.SelectCommand = sqllectura
            adap.Fill(tablaLeidos)
            Dim tablaCentros As New DataTable
            For Each row As DataRow In tablaLeidos.Rows

                ' Tipo, X and Y are selected as empty strings so the table has those columns. Tipo
                ' is filled from the movement below, while X and Y are left empty.
                Dim sqlcentros As New SqlCommand("select '' as Tipo, '' as X, '' as Y, c.GISLineaAltaOrigen as linea_alta_origen, c.GISTramoAltaOrigen as tramo_linea_alta_origen," & _
                                            " c.CodCentro as codigo_ct, c.NomCentro as descripcion_ct, Direccion as direccion, c.CodPostal as codigo_postal, " & _
                                            " c.Poblacion as poblacion, c.transformadores as transformadores, c.cuadrossalidas as cuadros, c.salidasporcuadros as salidas, c.GISCircuitos as circuitos," & _
                                            " c.Potencia as potencia_kwa, c.GISNUsuarios as numero_usuarios, c.GISPotenciaAnual as potencia_anual_consumo " & _
                                            "from centros as c " & _
                                            " where c.empresa = @empresa And c.codcentro = @centro ", db)
                sqlcentros.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                sqlcentros.Parameters.Add("@centro", SqlDbType.Int).Value = row("Identificador").ToString()
                Dim adap2 As New SqlDataAdapter
                sqlcentros.CommandTimeout = 0
                adap2.SelectCommand = sqlcentros
                Dim filasAntes As Integer = tablaCentros.Rows.Count
                adap2.Fill(tablaCentros)
                ' A movement whose centre code matches nothing adds no row and is skipped.
                If tablaCentros.Rows.Count = filasAntes Then Continue For
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("Tipo") = row("Proceso").ToString()
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("descripcion_ct") = tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("descripcion_ct").ToString.Replace("'", "")
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("direccion") = tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("direccion").ToString.Replace("'", "")
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("poblacion") = tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("poblacion").ToString.Replace("'", "")
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("linea_alta_origen") = tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("linea_alta_origen").ToString.Replace("'", "")
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("tramo_linea_alta_origen") = tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("tramo_linea_alta_origen").ToString.Replace("'", "")
                ' After Proceso is copied into Tipo, single quotes are removed from the
                ' descriptive and line/section text columns and from codigo_ct.
                tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("codigo_ct") = tablaCentros.Rows(tablaCentros.Rows.Count - 1).Item("codigo_ct").ToString.Replace("'", "")
            Next
            If tablaCentros.Rows.Count = 0 Then
                Return "Sin modificaciones"
            End If
            Dim fichero As String = AppPath(False) & "\centros_trans.csv"
            ' Unlike the subscriber file, this one is written as UTF-8, so non-ASCII text is kept.
            Using file As StreamWriter = New StreamWriter(fichero, False, Encoding.UTF8)
                Rfc4180Writerr.WriteDataTable(tablaCentros, file, True)
            End Using
            Return "OK"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens a WinSCP session and uploads AppPath(False)\fichero to
    ''' files/&lt;nombreEmpresa&gt;/in/fichero. For example, with nombreEmpresa "X" the remote path
    ''' is files/X/in/puntos_suministros.csv. It returns "OK" or the exception message.
    ''' </summary>
    Private Function enviarFichero(ByVal fichero As String, ByVal nombreEmpresa As String) As String
        Try
            Dim optionsFTP As New WinSCP.SessionOptions
            With optionsFTP
                ' Connection settings come from shared form or module fields. The host key
                ' fingerprint must match the server, or Open throws.
                .Protocol = WinSCP.Protocol.Sftp
                .HostName = rutaFTP
                .PortNumber = puertoFTP
                .UserName = usuarioFTP
                .Password = passFTP
                .SshHostKeyFingerprint = huellaFTP
            End With
            Using sessionFTP As New WinSCP.Session
                'conectando
                sessionFTP.Open(optionsFTP)

                Dim remoto As String = "files/" & nombreEmpresa & "/in/" & fichero
                Dim local As String = AppPath(False) & "\" & fichero
                Dim subida As WinSCP.TransferOperationResult
                ' The third argument False keeps the local file after upload, so it stays on disk
                ' until the next generation overwrites it.
                subida = sessionFTP.PutFiles(local, remoto, False)
                ' Check throws if any file in the transfer failed. The Catch turns that into the
                ' returned message, so "OK" is reached only after a checked upload.
                subida.Check()
            End Using
            Return "OK"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Acts as a toggle: if the centre lookup grid is visible, a click only hides it. Otherwise it
    ''' queries the company's centres, listing all of them when the code box is blank or only an
    ''' exact code match when it is not.
    ''' </summary>
    Private Sub btnBuscarCentroCod2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCentroCod2.Click
        Try
            If gridBuscarCentros.Visible Then
                gridBuscarCentros.Visible = False
                Exit Sub
            End If
            Dim DatosTemporal As New DataTable
            Dim sqlDatos As New SqlCommand, sqlAdaptador As SqlDataAdapter
            sqlDatos.Connection = db
            gridBuscarCentros.DataSource = Nothing
            ' A blank code means no @centro parameter, and the unfiltered query is used.
            If txtCodCentro2.Text.Trim = "" Then
                sqlDatos.CommandText = "Select CodCentro, NomCentro from centros where Empresa = @empresa order by CodCentro"
            Else
                sqlDatos.CommandText = "Select CodCentro, NomCentro from centros where Empresa = @empresa and CodCentro = @centro order by CodCentro "
                sqlDatos.Parameters.AddWithValue("@centro", Trim(txtCodCentro2.Text))
            End If
            sqlDatos.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            sqlAdaptador = New SqlDataAdapter(sqlDatos)
            sqlAdaptador.Fill(DatosTemporal)

            If DatosTemporal.Rows.Count > 0 Then
                gridBuscarCentros.SetDataBinding(DatosTemporal, "", True)
                ' The grid is shown only when rows came back, at a fixed position on the form.
                ' With no results it stays hidden and unbound.
                gridBuscarCentros.Location = New Point(182, 37)
                gridBuscarCentros.Visible = True
            Else
                gridBuscarCentros.DataSource = Nothing
                gridBuscarCentros.Visible = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the code search, but matches the name box as a substring and sorts by name.
    ''' </summary>
    Private Sub btnBuscarCentroNom2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCentroNom2.Click
        Try
            If gridBuscarCentros.Visible Then
                gridBuscarCentros.Visible = False
                Exit Sub
            End If
            Dim DatosTemporal As New DataTable
            Dim sqlDatos As New SqlCommand, sqlAdaptador As SqlDataAdapter
            sqlDatos.Connection = db
            gridBuscarCentros.DataSource = Nothing
            If txtNomCentro2.Text.Trim = "" Then
                sqlDatos.CommandText = "Select CodCentro, NomCentro from centros where Empresa = @empresa order by NomCentro"
            Else
                ' The entered text is wrapped in % on both sides, so "ABC" matches any name
                ' containing ABC. Any % or _ typed by the user also acts as a LIKE wildcard.
                sqlDatos.CommandText = "Select CodCentro, NomCentro from centros where Empresa = @empresa and NomCentro like '%' + @nombre + '%' order by NomCentro"
                sqlDatos.Parameters.AddWithValue("@nombre", Trim(txtNomCentro2.Text))
            End If
            sqlDatos.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            sqlAdaptador = New SqlDataAdapter(sqlDatos)
            sqlAdaptador.Fill(DatosTemporal)

            If DatosTemporal.Rows.Count > 0 Then
                gridBuscarCentros.SetDataBinding(DatosTemporal, "", True)
                gridBuscarCentros.Location = New Point(182, 37)
                gridBuscarCentros.Visible = True
            Else
                gridBuscarCentros.DataSource = Nothing
                gridBuscarCentros.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
