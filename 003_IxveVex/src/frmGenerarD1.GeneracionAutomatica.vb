' Builds D1 XML notification files for imported CUPS and prepares letter data for the customers
' behind selected CUPS, as part of the frmGenerarD1 form. generacionAutomatica clears the filter
' boxes and reloads clients. It then drops imported rows that match no client and checks each
' requested state against the company's EstadoTelegestionCUPS rows. For every row that survives it
' writes one XML file into a dated folder and records the state in the database. word_Click opens
' a panel of letter types, and btnCartas_Click uses the chosen type to rebuild CartasClientes from
' the selected grid rows. All three methods share form fields such as sSql, cmdBuscar, daBuscar,
' db, dtImport and dtWord, and cmdBuscar must already carry the @Empresa parameter its queries
' use.
Imports ClosedXML.Excel
Imports Ionic.Zip
Imports System.Data.SqlClient
Imports System.IO
Imports SybeVio.Info
Imports System.Xml

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    Private Sub generacionAutomatica()
        Try
            ' limpieza stays True only while the filter text boxes are emptied, and navegarPor is
            ' reset to 0 before clients are filtered again with no criteria.
            limpieza = True
            txtCodRL.Text = ""
            txtNomRL.Text = ""
            txtCodCT.Text = ""
            txtNomCT.Text = ""
            txtCodCli1.Text = ""
            txtCodCli2.Text = ""
            txtNomCli1.Text = ""
            txtNomCli2.Text = ""
            txtCUPSDesde.Text = ""
            txtCUPSHasta.Text = ""
            limpieza = False
            navegarPor = 0

            ' Each imported row is looked up in dtCli by its CUPS in column 0, and rows with no
            ' client are removed. The loop runs backwards so removing a row does not shift the
            ' index of rows still to be visited.
            FiltrarClientes()
            For i As Integer = dtImport.Rows.Count - 1 To 0 Step -1
                Dim drr As DataRow() = dtCli.Select("CUPS = '" & dtImport(i)(0) & "'")
                If drr.Length = 0 Then
                    dtImport.Rows.RemoveAt(i)
                End If
            Next

            ' With no imported rows left, the method ends without any message.
            If dtImport.Rows.Count = 0 Then
                Exit Sub
            End If

            Dim dtEstadoCUPS As New DataTable
            ' Every state row of the company is loaded once, and a CUPS may have several rows, one
            ' per state reached. The table is also updated in memory after each file, so later
            ' checks in the same run see states recorded earlier.
            sSql = "Select * FROM EstadoTelegestionCUPS WHERE Empresa=@Empresa"
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlDataAdapter(cmdBuscar)
            Dim sbI As New SqlCommandBuilder(daBuscar)
            sbI.GetInsertCommand()
            daBuscar.Fill(dtEstadoCUPS)

            ' Column 1 holds the requested state: 0 Alta, 1 Baja, 2 Modificación, 3 Baja por
            ' traslado. eliminar marks a state already recorded, so the user is asked whether to
            ' regenerate it. error_D1 marks a higher state already present, and the row is
            ' dropped. A CUPS with no state rows passes unchecked. Example: a request for 2
            ' against existing states 0 and 3 sets error_D1 because of the 3.
            For i As Integer = dtImport.Rows.Count - 1 To 0 Step -1
                Dim eliminar As Boolean = False
                Dim error_D1 As Boolean = False
                Dim dtEstado As New DataTable
                If dtEstadoCUPS.Select("CUPS='" & dtImport(i)(0) & "'").Length > 0 Then
                    dtEstado = dtEstadoCUPS.Select("CUPS='" & dtImport(i)(0) & "'").CopyToDataTable
                    Select Case dtImport(i)(1)
                        ' For Alta, an existing 0 is a repeat, and any existing 1, 2 or 3 blocks
                        ' the request.
                        Case 0 'Alta
                            For Each dRow As DataRow In dtEstado.Rows
                                If dRow.Item("Estado") = 0 Then
                                    eliminar = True
                                End If
                                If dRow.Item("Estado") = 2 Or dRow.Item("Estado") = 3 Or dRow.Item("Estado") = 1 Then
                                    error_D1 = True
                                End If
                            Next
                        ' For Baja, only an existing 1 counts as a repeat, and nothing blocks it,
                        ' so 1 behaves as the highest state.
                        Case 1 'Baja
                            For Each dRow As DataRow In dtEstado.Rows
                                If dRow.Item("Estado") = 1 Then
                                    eliminar = True
                                End If
                            Next
                        ' For Modificación, an existing 0 is allowed, while 3 or 1 block the
                        ' request.
                        Case 2 'Modificación
                            For Each dRow As DataRow In dtEstado.Rows
                                If dRow.Item("Estado") = 2 Then
                                    eliminar = True
                                End If
                                If dRow.Item("Estado") = 3 Or dRow.Item("Estado") = 1 Then
                                    error_D1 = True
                                End If
                            Next
                        ' For Baja por traslado, only an existing 1 blocks the request.
                        Case 3 'Baja por traslado
                            For Each dRow As DataRow In dtEstado.Rows
                                If dRow.Item("Estado") = 3 Then
                                    eliminar = True
                                End If
                                If dRow.Item("Estado") = 1 Then
                                    error_D1 = True
                                End If
                            Next
                        ' For an unknown state code, answering Yes ends the whole run before any
                        ' file is written, because files are only written in the later loop.
                        ' Answering No drops just this row.
                        Case Else
                            If MessageBox.Show("Hay un error en el archivo importado para el CUPS " & dtImport(i)(0) & vbCrLf & ". No se corresponde con ningún estado válido, revíselo para importar correctamente" & vbCrLf & "¿Desea interrumpir el proceso? ", "Welnerio", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                                Exit Sub
                            Else
                                dtImport.Rows.RemoveAt(i)
                            End If
                    End Select
                End If

                ' error_D1 is checked before eliminar, so a blocked row is removed without asking
                ' about regeneration.
                If error_D1 = True Then
                    MessageBox.Show("El CUPS " & dtImport(i)(0) & " ya se encuentra en un estado superior, no se puede generar este estado.", "Welnerio")
                    dtImport.Rows.RemoveAt(i)
                Else
                    If eliminar = True Then
                        'Se ofrece eliminarlo de la lista
                        If MessageBox.Show("El CUPS " & dtImport(i)("CUPS") & " ya se encuentra en el estado seleccionado, desea volver a generar el fichero?", "Welnerio", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                            dtImport.Rows.RemoveAt(i)
                        End If
                    End If
                End If
            Next

            ' Each remaining row produces one file. The sender code comes from
            ' Empresa.NumEmpUniversal and the receiver code from the subscriber's emppeaje. Both
            ' are left-padded to four digits, so 21 becomes "0021".
            For Each entry In dtImport.Rows
                Dim codEmpDestino As String = ""
                Dim codEmpEmisora As String = ""
                Dim numEmp As Integer

                sSql = "select NumEmpUniversal from Empresa where CodigoEmpresa = @Empresa "
                Dim cmdEnt As New SqlCommand(sSql, db)
                cmdEnt.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                numEmp = cmdEnt.ExecuteScalar
                codEmpEmisora = numEmp.ToString.PadLeft(4, "0")

                sSql = "select emppeaje from abonados where Empresa = @Empresa and CUPS=@CUPS"
                cmdEnt = New SqlCommand(sSql, db)
                cmdEnt.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdEnt.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = entry("CUPS")
                numEmp = cmdEnt.ExecuteScalar
                codEmpDestino = numEmp.ToString.PadLeft(4, "0")

                ' The request code is today's date as yyyyMMdd followed by "0000", so every file
                ' generated on the same day carries the same code.
                Dim codSolicitud As String = Date.Now.ToString("yyyyMMdd") & "0000"
                Dim fechaSolicitud As String = Date.Now.ToString("yyyy-MM-ddTHH:mm:ss")

                ' Requests 0 and 2 get billing periodicity 2, and requests 1 and 3 get 1. The
                ' value is written as "02" or "01", and only in the older layout.
                Dim periodicidad As Integer
                If entry(1) = 2 Or entry(1) = 0 Then
                    periodicidad = 2
                Else
                    periodicidad = 1
                End If

                Dim myWriter2 As XmlTextWriter = Nothing
                Dim mySwriter2 As New StringWriter
                Dim xmlWriter2 As New XmlTextWriter(mySwriter2)
                ' Files go to FicherosXML\D1\dd-MM-yyyy under AppPath(False), and each folder
                ' level is created when missing.
                Dim dest2 As String = AppPath(False) & "\FicherosXML\D1"
                If Directory.Exists(dest2) = False Then
                    MkDir(dest2)
                End If
                Dim sFecha = Date.Today.ToString("dd-MM-yyyy")
                dest2 = dest2 & "\" & sFecha
                If Directory.Exists(dest2) = False Then
                    MkDir(dest2)
                End If

                ' The name is "D1", then the two-digit state, then the CUPS, then ".xml". For
                ' example, state 3 gives "D103" plus the CUPS. Generating the same CUPS and state
                ' again on the same day replaces the earlier file, and the declaration states
                ' ISO-8859-1.
                Dim nombreFich As String = "D1" & entry(1).ToString.PadLeft(2, "0") & entry(0) & ".xml"
                myWriter2 = New XmlTextWriter(dest2 & "\" & nombreFich, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                Try
                myWriter2.Formatting = Formatting.Indented
                myWriter2.Indentation = 4
                myWriter2.WriteStartDocument()
                ' When NuevosFormatosXML returns 0, the older layout is used: root MensajeMotivo
                ' with an AgenteSolicitante attribute, CUPS in Codigo, Version 02 and
                ' PeriodicidadFacturacion. Any other value gives root
                ' MensajeNotificacionCambiosATRDesdeDistribuidor, with a CUPS element and the
                ' planned change date.
                If NuevosFormatosXML() = 0 Then
                    myWriter2.WriteStartElement("MensajeMotivo")
                Else
                    myWriter2.WriteStartElement("MensajeNotificacionCambiosATRDesdeDistribuidor")
                End If
                myWriter2.WriteAttributeString("xmlns", "http://localhost/elegibilidad")

                If NuevosFormatosXML() = 0 Then
                    myWriter2.WriteAttributeString("AgenteSolicitante", codEmpEmisora)
                    myWriter2.WriteStartElement("Cabecera")
                    myWriter2.WriteStartElement("CodigoREEEmpresaEmisora")
                    myWriter2.WriteString(codEmpEmisora)
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CodigoREEEmpresaDestino")
                    myWriter2.WriteString(codEmpDestino)
                    myWriter2.WriteEndElement()
                    myWriter2.WriteStartElement("CodigoDelProceso")
                    myWriter2.WriteString("D1")
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CodigoDePaso")
                    myWriter2.WriteString("01")
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CodigoDeSolicitud")
                    myWriter2.WriteString(codSolicitud)
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("SecuencialDeSolicitud")
                    myWriter2.WriteString("01")
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("Codigo")
                    myWriter2.WriteString(entry("CUPS"))
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("FechaSolicitud")
                    myWriter2.WriteString(fechaSolicitud)
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("Version")
                    myWriter2.WriteString("02")
                    myWriter2.WriteEndElement()
                    ' Closes Cabecera. Every WriteStartElement needs a matching WriteEndElement,
                    ' or the elements that follow nest under the wrong parent.
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("NotificacionCambiosATRDesdeDistribuidor")

                    myWriter2.WriteStartElement("MotivoCambioATRDesdeDistribuidora")
                    myWriter2.WriteString(entry(1).ToString.PadLeft(2, "0"))
                    myWriter2.WriteEndElement()

                    myWriter2.WriteEndElement()

                    ' PeriodicidadFacturacion is written after
                    ' NotificacionCambiosATRDesdeDistribuidor is closed, so it sits directly under
                    ' the root element.
                    myWriter2.WriteStartElement("PeriodicidadFacturacion")
                    myWriter2.WriteString(periodicidad.ToString.PadLeft(2, "0"))
                    myWriter2.WriteEndElement()

                    ' Closes the root element of the older layout.
                    myWriter2.WriteEndElement()
                Else
                    myWriter2.WriteStartElement("Cabecera")

                    myWriter2.WriteStartElement("CodigoREEEmpresaEmisora")
                    myWriter2.WriteString(codEmpEmisora)
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CodigoREEEmpresaDestino")
                    myWriter2.WriteString(codEmpDestino)
                    myWriter2.WriteEndElement()
                    myWriter2.WriteStartElement("CodigoDelProceso")
                    myWriter2.WriteString("D1")
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CodigoDePaso")
                    myWriter2.WriteString("01")
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CodigoDeSolicitud")
                    myWriter2.WriteString(codSolicitud)
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("SecuencialDeSolicitud")
                    myWriter2.WriteString("01")
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("FechaSolicitud")
                    myWriter2.WriteString(fechaSolicitud)
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("CUPS")
                    myWriter2.WriteString(entry("CUPS"))
                    myWriter2.WriteEndElement()

                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("NotificacionCambiosATRDesdeDistribuidor")

                    myWriter2.WriteStartElement("MotivoCambioATRDesdeDistribuidora")
                    myWriter2.WriteString(entry(1).ToString.PadLeft(2, "0"))
                    myWriter2.WriteEndElement()

                    myWriter2.WriteStartElement("FechaPrevistaAplicacionCambioATR")
                    ' The date picker's value is reformatted as yyyy-MM-dd for the planned
                    ' application date.
                    myWriter2.WriteString(Date.Parse(dtPFechaCambio.Value).ToString("yyyy-MM-dd"))
                    myWriter2.WriteEndElement()

                    myWriter2.WriteEndElement()
                End If

                Dim xmlStringB2 As String = mySwriter2.ToString()
                mySwriter2.Close()
                Finally
                ' The Finally closes the file even when writing fails. The exception then reaches
                ' the outer Catch, which stops the run, so this row's state and any later rows are
                ' not processed.
                myWriter2.Close()
                End Try

                ' A row with the same CUPS and state decides the statement: when none exists a new
                ' row is inserted, otherwise only FechaCreacion is set to today. The state is
                ' passed as the text of its code.
                Dim dRE As DataRow() = dtEstadoCUPS.Select("CUPS = '" & entry("CUPS") & "' AND Estado = " & entry(1))

                If dRE.Length = 0 Then
                    sSql = "INSERT INTO EstadoTelegestionCUPS(Empresa, CUPS, Estado, FechaCreacion) VALUES (@Empresa,@CUPS,@Estado,@FechaCreacion)"
                Else
                    sSql = "UPDATE EstadoTelegestionCUPS SET FechaCreacion=@FechaCreacion WHERE Empresa=@Empresa AND CUPS=@CUPS AND Estado=@Estado"
                End If

                Dim cmd As New SqlCommand(sSql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = entry("CUPS")
                cmd.Parameters.Add("@Estado", SqlDbType.NVarChar).Value = entry(1).ToString
                cmd.Parameters.Add("@FechaCreacion", SqlDbType.DateTime).Value = Date.Today
                cmd.ExecuteNonQuery()
                ' Adding the new row in memory makes a second import line with the same CUPS and
                ' state take the UPDATE path instead of inserting a duplicate.
                If dRE.Length = 0 Then
                    Dim drNuevo As DataRow = dtEstadoCUPS.NewRow
                    drNuevo("CUPS") = entry("CUPS")
                    drNuevo("Estado") = entry(1)
                    dtEstadoCUPS.Rows.Add(drNuevo)
                End If
            Next

            ' Raising Visualizar's click refreshes the displayed data before the import panel is
            ' hidden.
            Visualizar.PerformClick()

            pnlImportarExcel.Visible = False

            MessageBox.Show("Proceso terminado")
        Catch ex As Exception
            ' Any exception shows its message and ends the run, while files already written and
            ' states already recorded stay in place.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Each click toggles pnlWord. Opening it reloads the company's letter types into dtWord and
    ''' binds them with Descripcion shown, Codigo as the value and nothing preselected. With no
    ''' letter types, the panel stays hidden.
    ''' </summary>
    Private Sub word_Click(sender As Object, e As EventArgs) Handles word.Click
        Try
            If pnlWord.Visible Then
                pnlWord.Visible = False
            Else
                sSql = "select * from [TIPO Carta] where Empresa=@Empresa"
                cmdBuscar.CommandText = sSql
                daBuscar = New SqlDataAdapter(cmdBuscar)
                dtWord.Clear()
                daBuscar.Fill(dtWord)

                If dtWord.Rows.Count = 0 Then
                    MessageBox.Show("No hay cartas disponibles para mostrar. Por favor, registre la carta de notificación de cambio de telegestión en " & vbCrLf & "el mantenimiento de tipos de carta", "Welnerio")
                    Exit Sub
                End If

                cbCartas.DataSource = dtWord
                cbCartas.DisplayMember = "Descripcion"
                cbCartas.ValueMember = "Codigo"
                cbCartas.SelectedIndex = -1

                pnlWord.Visible = True
                pnlWord.BringToFront()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnCartas_Click(sender As Object, e As EventArgs) Handles btnCartas.Click
        Try
            If cbCartas.SelectedIndex = -1 Then Exit Sub

            ' The clone has dtDatos's columns and no rows, and the DataRow behind each selected
            ' grid row is copied into it.
            Dim dt As DataTable = dtDatos.Clone

            For Each i In gridDatos.SelectedRows
                dt.ImportRow(gridDatos.Item(i).Row)
            Next

            For i As Integer = dt.Rows.Count - 1 To 0 Step -1
                ' A row is kept when Estado3 or Estado1 holds a value. Rows with both empty are
                ' removed, going backwards so indices stay valid.
                If dt(i)("Estado3") Is DBNull.Value And dt(i)("Estado1") Is DBNull.Value Then
                    dt.Rows.RemoveAt(i)
                End If
            Next

            If dt.Rows.Count = 0 Then
                MessageBox.Show("No se ha seleccionado ningún CUPS con telegestión activa. Los CUPS sin telegestión no necesitan ser notificados", "Welnerio")
                Exit Sub
            End If

            ' Collects each subscriber's name, CUPS and full address by joining Abonados,
            ' Domicilios and Ciudades for the company.
            sSql = "select Abonados.CodAbonado, Abonados.CUPS, Abonados.NombreAbonado, Domicilios.TipoCalle, Domicilios.NombreCalle, Abonados.NumDomicilio, Ciudades.[texto-ciudad] AS Ciudad, Domicilios.Codpostal " & _
                " from Abonados INNER JOIN Domicilios on Abonados.Domicilio=Domicilios.Codigo INNER JOIN Ciudades  ON Domicilios.Ciudad = Ciudades.Codigo WHERE Empresa=@Empresa"
            cmdBuscar.CommandText = sSql
            Dim dt2 As New DataTable
            daBuscar = New SqlDataAdapter(cmdBuscar)
            daBuscar.Fill(dt2)

            sSql = "select * from CartasClientes WHERE Empresa=@Empresa"
            ' CartasClientes is emptied completely before the reload. dtC therefore gets the
            ' table's columns, and the rows added below replace whatever letters were stored
            ' before.
            cmdBuscar.CommandText = "delete from CartasClientes"
            cmdBuscar.ExecuteNonQuery()
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlDataAdapter(cmdBuscar)
            ' The command builder lets the Update call below send the new rows as inserts.
            Dim sbl As New SqlCommandBuilder(daBuscar)
            Dim dtC As New DataTable
            daBuscar.Fill(dtC)

            ' One letter row is added for each subscriber address returned by the query above
            ' whose CUPS is among the selected rows.
            For Each reg In dt2.Rows
                If dt.Select("CUPS = '" & reg("CUPS") & "'").Length = 0 Then Continue For
                Dim regNuevo As DataRow = dtC.NewRow
                regNuevo("CodigoAbonado") = reg("CodAbonado")
                regNuevo("Nombre") = reg("NombreAbonado")

                'Verificar que no este ya el tipo de calle dentro del nombre de la calle (Ej: C/ Belgrano--> NombreCalle=C/ Belgrano TipoCalle= C/ )
                Dim tamTCalle As Integer = reg("TipoCalle").ToString.Length
                ' The length test keeps Substring from failing when the street name is shorter
                ' than the street type. For example, TipoCalle "Av" with NombreCalle "Mayor" and
                ' number 5 gives "Av. Mayor, 5".
                If reg("NombreCalle").ToString.Length >= tamTCalle AndAlso reg("NombreCalle").ToString.Substring(0, tamTCalle) = reg("TipoCalle").ToString Then
                    regNuevo("direccion") = reg("NombreCalle").ToString & ", " & reg("NumDomicilio")
                Else
                    regNuevo("direccion") = reg("TipoCalle").ToString & ". " & reg("NombreCalle").ToString & ", " & reg("NumDomicilio").ToString
                End If
                regNuevo("Ciudad") = reg("Ciudad")
                regNuevo("CodPos") = reg("CodPostal")

                dtC.Rows.Add(regNuevo)
            Next
            ' Inserts every letter row built above into CartasClientes.
            daBuscar.Update(dtC)

            ' Reads the Fichero column of the chosen letter type, matching Codigo against the
            ' combo's selected value.
            Dim cartaSeleccionada As String = dtWord.Select("Codigo= " & cbCartas.SelectedValue)(0)("Fichero").ToString

            MessageBox.Show("Proceso terminado")
            ' Clears the selection and hides the panel, so the next click of word reloads the
            ' letter list.
            cbCartas.SelectedIndex = -1
            pnlWord.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
