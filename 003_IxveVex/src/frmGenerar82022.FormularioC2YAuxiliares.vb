' Builds the C2 text file from last year's municipal tax on invoices, and provides the helpers and
' button handlers that drive the report generators. FormularioC2 reads the distinct municipality
' and province INE codes that occur in the invoices. It recreates a work table only to borrow its
' columns, and adds one summed row per code pair, or one overall total when the differentiated
' option is off. It then writes those rows as semicolon-separated lines. The continue buttons must
' be pressed in order: the registration-date panel first, then the quality-zone panel when A1, A2
' or B2 is ticked, and only then are the BackgroundWorkers started, each running one generator and
' hiding its spinner when done.
Imports System.Data.SqlClient
Imports System.IO
Imports System.ComponentModel

Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

    '###################################################################################################################################################
    '########################################################## INICIO ZONA FORMULARIO C2 2022 #########################################################
    '###################################################################################################################################################
    Private Sub FormularioC2()
        ' Any exception, from the first query to writing the file, ends the method, and its
        ' message is shown in a box.
        Try

            ' Goes into COD_DIS on every row and into the file name; CodigoEmpR1 gives "R1-" when
            ' no value is stored.
            Dim Empresa = CodigoEmpR1(CodigoEmpresa)

            Dim CmdText As String
            ' The left joins keep invoices whose town or province has no match, so such invoices
            ' add a pair with null codes. The year is concatenated as a number, so the filter is
            ' always the year before the current one.
            CmdText = "select distinct c.CodigoINE as municipio, p.CodigoINE as provincia from ImpuestoMunicipalFacturas i " & _
                     " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " & _
                     " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " & _
                     " where i.Empresa = @empresa and Año = " & Now.Year - 1 & " "
            Dim sqlcmd As New SqlCommand(CmdText, db)
            sqlcmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)

            Dim salida As New SqlDataAdapter(sqlcmd)
            Dim Tabla As New DataTable
            salida.Fill(Tabla)

            ' Returning here happens before the drop below, so the work table from an earlier run
            ' is left in place.
            If Tabla.Rows.Count = 0 Then
                MsgBox("Formulario C2 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The drop is wrapped in an empty Try so that the first run, when the table does not
            ' exist yet, still goes on to CREATE.
            Dim sqlTXT As New SqlCommand("Drop table " & nombretablaC2 & "", db)
            Try
                sqlTXT.ExecuteNonQuery()
            Catch
            End Try

            sqlTXT.CommandText = "CREATE TABLE " & nombretablaC2 & " (COD_DIS nvarchar(6), municipio nvarchar(4),provincia nvarchar(2), tasa float, año int)"
            sqlTXT.ExecuteNonQuery()

            ' The table was just created, so this fill returns no rows but gives TablaTXT the five
            ' columns that NewRow needs below.
            Dim sqlcmdTXT As New SqlCommand("Select * from " & nombretablaC2 & "", db)
            Dim salidaTXT As New SqlDataAdapter(sqlcmdTXT)
            Dim TablaTXT As New DataTable
            salidaTXT.Fill(TablaTXT)
            Dim bui As New SqlCommandBuilder(salidaTXT)

            ' In differentiated mode there is one sum query per code pair, and in the other mode a
            ' single total for the whole company and year.
            If rbDiferenciado.Checked Then
                For Each r As DataRow In Tabla.Rows


                    Dim CmdTextDesglose As String
                    ' SUM with no GROUP BY always returns one row, so the Rows.Count check below
                    ' passes even when nothing matches. A pair with null codes matches nothing
                    ' under the equality filters, and its row gets a null tasa, which the writer
                    ' prints as 0.00.
                    CmdTextDesglose = "select round(sum(i.Impuesto),2) as impuesto from ImpuestoMunicipalFacturas i  left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo  left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia  where i.Empresa = @empresa and Año = " & Now.Year - 1 & " and c.CodigoINE = @municipio and p.CodigoINE = @provincia "
                    Dim sqlcmdDesglose As New SqlDataAdapter(CmdTextDesglose, db)

                    sqlcmdDesglose.SelectCommand.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                    ' The values are taken straight from the distinct row, so they can be DBNull
                    ' when the join found no code.
                    sqlcmdDesglose.SelectCommand.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = r("municipio")
                    sqlcmdDesglose.SelectCommand.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = r("provincia")


                    Dim DataDesglose As New DataTable
                    sqlcmdDesglose.Fill(DataDesglose)

                    If DataDesglose.Rows.Count > 0 Then
                        Dim row As DataRow = TablaTXT.NewRow

                        row("COD_DIS") = Empresa
                        ' A 5-character code is passed whole and a 6-character code is cut to its
                        ' first 5. Any other length leaves municipio as DBNull, which prints as an
                        ' empty field. For example, "28079" comes back as "079" followed by its DC
                        ' from MunicipiosINE.
                        If r("municipio").ToString.Length = 5 Then
                            row("municipio") = getMunicipioINE(r("municipio").ToString)
                        ElseIf r("municipio").ToString.Length = 6 Then
                            row("municipio") = getMunicipioINE(r("municipio").ToString.Substring(0, 5))
                        End If

                        ' A province code shorter than 2 characters is left DBNull; longer ones
                        ' keep only their first two characters.
                        If Not r("provincia").ToString.Length < 2 Then
                            row("provincia") = r("provincia").ToString.Substring(0, 2)
                        End If

                        row("tasa") = DataDesglose.Rows(0).Item("impuesto")
                        row("año") = Now.Year - 1

                        TablaTXT.Rows.Add(row)
                    End If


                Next
            Else

                Dim CmdTextDesglose As String
                CmdTextDesglose = "select round(sum(i.Impuesto),2) as impuesto from ImpuestoMunicipalFacturas i  left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo  left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia  where i.Empresa = @empresa and Año = " & Now.Year - 1 & ""
                Dim sqlcmdDesglose As New SqlCommand(CmdTextDesglose, db)
                sqlcmdDesglose.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                Dim salidaDesglose As New SqlDataAdapter(sqlcmdDesglose)
                Dim DataDesglose As New DataTable
                salidaDesglose.Fill(DataDesglose)

                If DataDesglose.Rows.Count > 0 Then
                    Dim row As DataRow = TablaTXT.NewRow

                    ' The total row carries empty municipality and province, so its line starts
                    ' with ";;".
                    row("COD_DIS") = Empresa
                    row("municipio") = ""
                    row("provincia") = ""

                    row("tasa") = DataDesglose.Rows(0).Item("impuesto")
                    row("año") = Now.Year - 1

                    TablaTXT.Rows.Add(row)
                End If
            End If


            ' The file goes into the AppPath(True) folder, named with the fixed prefix, the
            ' distributor code and last year. Passing False overwrites any file of the same name.
            Dim salidaSituacionFichero As New StreamWriter(AppPath(True) & "\" & "CIR8_2021_C2_" & Empresa & "_" & Now.Year - 1 & ".txt", False)

            ' Each line is municipality;province;CCAA text box;tax. For example, "0796", "28",
            ' "13" and a tasa of 1234.5 give "0796;28;13;1234.50", with the decimal separator of
            ' the current culture.
            For Each rowTCE As DataRow In TablaTXT.Rows
                salidaSituacionFichero.Write(IIf(rowTCE("municipio").ToString() <> "", rowTCE("municipio").ToString(), "") & ";")
                salidaSituacionFichero.Write(IIf(rowTCE("provincia").ToString() <> "", rowTCE("provincia").ToString(), "") & ";")
                salidaSituacionFichero.Write(IIf(TxtCCAA.Text <> "", TxtCCAA.Text, "") & ";")

                ' A DBNull tasa turns into "" through ToString, so this branch writes "0.00" for
                ' it.
                If rowTCE("tasa").ToString() <> "" Then
                    salidaSituacionFichero.Write(IIf(rowTCE("tasa").ToString() <> "", Format(Double.Parse(rowTCE("tasa")), "0.00") & "", "") & vbNewLine)
                Else
                    salidaSituacionFichero.Write("0.00" & vbNewLine)
                End If

            Next
            salidaSituacionFichero.Close()
            MessageBox.Show("Formulario C2 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    '#######################################################################################################################################################
    '########################################################## INICIO FUNCIONES PARA FICHERO FORMULARIO ###################################################
    '#######################################################################################################################################################

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ' el codigo de la empresa hay que formatearlo de la siguiente forma: ->>>> R1-XXXXXXXX
    Private Function CodigoEmpR1(ByVal Empresa) As String
        ' With On Error GoTo, a failing statement shows its message and Resume Next carries on
        ' after it. A failed Fill therefore leaves the table empty, and the default result is
        ' returned.
        On Error GoTo L0

        Dim CmdText As String
        CmdText = "select oficio from empresa where CodigoEmpresa = @empresa"
        Dim sqlcmd As New SqlCommand(CmdText, db)
        sqlcmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)

        Dim salida As New SqlDataAdapter(sqlcmd)
        Dim Tabla As New DataTable
        salida.Fill(Tabla)

        ' The default is set before the checks, so a missing company or a null oficio gives "R1-".
        ' A stored oficio replaces the whole string and is used as is, with no prefix added.
        CodigoEmpR1 = "R1-"
        If Tabla.Rows.Count <> 0 Then
            If Not IsDBNull(Tabla.Rows(0).Item("oficio")) Then
                CodigoEmpR1 = Tabla.Rows(0).Item("oficio")
            End If
        End If
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Private Function Equipo(ByVal Cliente) As String
        ' Looks only at the first matching meter row of the subscriber. It returns "MEC" when that
        ' row's AD is "A", and "SMT" when there is no row, AD is null or AD has any other value.
        On Error GoTo L0
        Dim CmdText As String

        CmdText = "select * from contadores where Empresa = @empresa and tipoaparato=1 and claseaparato=1 and abonado=@abonado"
        Dim sqlcmd As New SqlCommand(CmdText, db)
        sqlcmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        ' Concatenating with "" turns a Nothing subscriber into an empty string, so the parameter
        ' always gets a value.
        sqlcmd.Parameters.AddWithValue("@abonado", Cliente & "")

        Dim salida As New SqlDataAdapter(sqlcmd)
        Dim Tabla As New DataTable
        salida.Fill(Tabla)

        Equipo = "SMT"
        If Tabla.Rows.Count <> 0 Then
            If Not IsDBNull(Tabla.Rows(0).Item("AD")) Then
                If Tabla.Rows(0).Item("AD") = "A" Then
                    Equipo = "MEC"
                End If
            End If

        End If
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Private Function getMunicipioINE(ByVal municipio As String) As String
        On Error GoTo L0

        ' Only a 5-character code is split into a 2-digit province and a 3-digit municipality. Any
        ' other length runs the query with both parts empty.
        If municipio = "" Then
            Return ""
        End If

        Dim Provincia As String = ""
        Dim Municipio2 As String = ""
        If municipio.Length = 5 Then
            Provincia = municipio.Substring(0, 2)
            Municipio2 = municipio.Substring(2, 3)
        End If
        Dim sqlCmdMun As New SqlCommand("select DC from MunicipiosINE where Provincia=@provincia and Municipio = @municipio", db)
        sqlCmdMun.Parameters.AddWithValue("@provincia", Provincia)
        sqlCmdMun.Parameters.AddWithValue("@municipio", Municipio2)
        Dim sqlDataMun As New SqlDataAdapter(sqlCmdMun)
        Dim TablaMun As New DataTable
        sqlDataMun.Fill(TablaMun)
        ' The result is the 3-digit municipality followed by its DC, for example "079" plus DC.
        ' When no row is found, the empty string is returned.
        If TablaMun.Rows.Count <> 0 Then
            Return Municipio2 & TablaMun.Rows(0).Item("DC").ToString
        End If

        ' This Return keeps normal flow from falling into the error handler below.
        Return ""
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Private Function getCINI(ByVal alquiler As String, ByVal potencia As String, ByVal tarifa As String, ByVal hostname As String, ByVal fases As String, ByVal Acfactura As String, ByVal AD As String, ByVal Marca As String, ByVal Telefono As String, ByVal SituacionTG As Integer) As String
        On Error GoTo L0

        Dim i As String = ""
        Dim s As String = ""
        Dim t As String = ""

        ' The code is "I310" + i + s + t + "0". i is "1" for a non-empty rental other than "0",
        ' and "2" otherwise.
        If alquiler <> "" And alquiler <> "0" Then
            i = "1"
        Else
            i = "2"
        End If

        Dim potenciaNum As Double
        If potencia <> "" Then
            potenciaNum = Double.Parse(potencia)
        Else
            potenciaNum = 0
        End If

        ' SituacionTG 3 gives "2", 1 gives "3", and every other value gives "1".
        If SituacionTG = 3 Then
            s = "2"
        Else
            If SituacionTG = 1 Then
                s = "3"
            Else
                s = "1"
            End If
        End If

        ' The bands are checked one after another and do not overlap: up to 15 is I, up to 50 is
        ' O, up to 450 is M or N, up to 10000 is L, and above that is K. An empty potencia counts
        ' as 0 and falls in I. Example: rental "5", SituacionTG 1 and potencia "30" give
        ' "I31013O0".
        If potenciaNum <= 15 Then
            t = "I"
        End If

        If potenciaNum > 15 And potenciaNum <= 50 Then
            t = "O"
        End If

        If potenciaNum > 50 And potenciaNum <= 450 Then
            ' Acfactura is compared with the number 3, so "3" selects M and any other numeric
            ' value selects N.
            If Acfactura = 3 Then 'marcado
                t = "M"
            Else ' sin marcar
                t = "N"
            End If
        End If

        If potenciaNum > 450 And potenciaNum <= 10000 Then
            t = "L"
        End If

        If potenciaNum > 10000 Then
            t = "K"
        End If

        getCINI = "I310" + i + s + t + "0"
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Private Function getCINIFrm11(ByVal potencia As String, ByVal tipoInstalacion As String, ByVal tension As String) As String
        On Error GoTo L0

        Dim i As String = ""
        Dim s As String = ""
        Dim t As String = ""

        ' Tipo de Instalacion
        If tipoInstalacion = "I" Then
            i = 1
        ElseIf tipoInstalacion = "C" Then
            i = 2
        ElseIf tipoInstalacion = "L" Then
            i = 3
        ElseIf tipoInstalacion = "S" Then
            i = 4
        ElseIf tipoInstalacion = "M" Then
            i = 9
        Else
            i = 2
        End If

        ' Tension de Suministro
        Dim tensionNum As Double
        ' Empty or non-numeric tension becomes 0. Any value outside the list, including 0, falls
        ' to "M", the same letter as 15.
        If IsNumeric(tension) And tension <> "" Then
            tensionNum = Double.Parse(tension)
        Else
            tensionNum = 0
        End If

        If tensionNum = 1 Then
            t = "C"
        ElseIf tensionNum = 3 Then
            t = "D"
        ElseIf tensionNum = 5 Then
            t = "E"
        ElseIf tensionNum = 5.5 Then
            t = "F"
        ElseIf tensionNum = 6 Then
            t = "G"
        ElseIf tensionNum = 6.6 Then
            t = "H"
        ElseIf tensionNum = 10 Then
            t = "I"
        ElseIf tensionNum = 11 Then
            t = "J"
        ElseIf tensionNum = 12 Then
            t = "K"
        ElseIf tensionNum = 13.2 Then
            t = "L"
        ElseIf tensionNum = 15 Then
            t = "M"
        ElseIf tensionNum = 16 Then
            t = "N"
        ElseIf tensionNum = 20 Then
            t = "O"
        ElseIf tensionNum = 22 Then
            t = "P"
        ElseIf tensionNum = 24 Then
            t = "Q"
        ElseIf tensionNum = 25 Then
            t = "R"
        ElseIf tensionNum = 30 Then
            t = "S"
        ElseIf tensionNum = 33 Then
            t = "T"
        Else
            t = "M"
        End If

        'Potencia Instalada
        Dim potenciaNum As Double
        If potencia <> "" Then
            potenciaNum = Double.Parse(potencia)
        Else
            potenciaNum = 0
        End If

        ' The thresholds are lower bounds checked from the top down. Zero, negative or empty
        ' potencia gives "Z". Example: type "C", tension "20" and potencia "400" give "I22452OH".
        If potenciaNum >= 1250 Then
            s = "K"
        ElseIf potenciaNum >= 1000 Then
            s = "J"
        ElseIf potenciaNum >= 630 Then
            s = "I"
        ElseIf potenciaNum >= 400 Then
            s = "H"
        ElseIf potenciaNum >= 250 Then
            s = "G"
        ElseIf potenciaNum >= 160 Then
            s = "F"
        ElseIf potenciaNum >= 100 Then
            s = "E"
        ElseIf potenciaNum >= 50 Then
            s = "D"
        ElseIf potenciaNum >= 25 Then
            s = "C"
        ElseIf potenciaNum >= 15 Then
            s = "B"
        ElseIf potenciaNum > 0 Then
            s = "A"
        Else
            s = "Z"
        End If

        getCINIFrm11 = "I2245" + i + t + s

        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Private Sub btnContinuarZonaCalidad_Click(sender As Object, e As EventArgs) Handles btnContinuarZonaCalidad.Click
        ' If no zone radio is checked, zonaCalidad keeps its previous value.
        pnlZonaCalidad.Visible = False

        If rbU.Checked = True Then
            zonaCalidad = "U"
        End If
        If rbSU.Checked = True Then
            zonaCalidad = "SU"
        End If
        If rbRC.Checked = True Then
            zonaCalidad = "RC"
        End If
        If rbRD.Checked = True Then
            zonaCalidad = "RD"
        End If

        ' Each generator that is ticked gets its spinner shown and a new worker. Assigning to the
        ' WithEvents field re-attaches the Handles methods, so every run starts on a worker that
        ' is not busy.
        If chkA1.Checked Then
            cargando1.Visible = True
            bgf1 = New BackgroundWorker
            bgf1.RunWorkerAsync()
        End If

        If ChkA2.Checked Then
            cargando2.Visible = True
            bgf2 = New BackgroundWorker
            bgf2.RunWorkerAsync()
        End If

        If chkA4.Checked Then
            cargando4.Visible = True
            bgf4 = New BackgroundWorker
            bgf4.RunWorkerAsync()
        End If

        If chkB2.Checked Then
            cargandoB2.Visible = True
            bgfb2 = New BackgroundWorker
            bgfb2.RunWorkerAsync()
        End If

        If chkB21.Checked Then
            cargandob21.Visible = True
            bgfB21 = New BackgroundWorker
            bgfB21.RunWorkerAsync()
        End If

        If chkFC2.Checked Then
            cargandoC2.Visible = True
            bgfC2 = New BackgroundWorker
            bgfC2.RunWorkerAsync()
        End If


    End Sub

    Private Sub btnContinuarFechaAlta_Click(sender As Object, e As EventArgs) Handles btnContinuarFechaAlta.Click
        pnlFechaAlta.Visible = False

        ' Stores the column name that the generators use as the registration date.
        If RBFechaAltaComer.Checked Then
            fechaAlta = "fechaaltacomer"
        End If
        If RBFechaAlta.Checked Then
            fechaAlta = "fechaalta"
        End If


        ' A1, A2 and B2 also need a quality zone. In that case every start, including B21, C2 and
        ' A4, is left to the quality-zone button.
        If chkA1.Checked Or ChkA2.Checked Or chkB2.Checked Then
            pnlZonaCalidad.Location = New System.Drawing.Point(205, 77)
            pnlZonaCalidad.Visible = True
            pnlZonaCalidad.BringToFront()

        Else

            ' Without those forms no zone is asked for, and the remaining ticked generators start
            ' directly from here.
            If chkB21.Checked Then
                cargandob21.Visible = True
                bgfB21 = New BackgroundWorker
                bgfB21.RunWorkerAsync()
            End If

            If chkFC2.Checked Then
                cargandoC2.Visible = True
                bgfC2 = New BackgroundWorker
                bgfC2.RunWorkerAsync()
            End If

            If chkA4.Checked Then
                cargando4.Visible = True
                bgf4 = New BackgroundWorker
                bgf4.RunWorkerAsync()
            End If

        End If


    End Sub

    Private Sub bgf0_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgf0.DoWork
        Formulario0()
    End Sub

    Private Sub bgf1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgf1.DoWork
        FormularioA1()
    End Sub

    Private Sub bgf2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgf2.DoWork
        FormularioA2()
    End Sub

    Private Sub bgf1_1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgf1_1.DoWork
        Formulario1_1()
    End Sub

    Private Sub bgf2B_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgf2B.DoWork
        Formulario2B()
    End Sub

    Private Sub bgfb2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgfb2.DoWork
        FormularioB2()
    End Sub

    Private Sub bgfB21_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgfB21.DoWork
        FormularioB21()
    End Sub

    Private Sub bgfB3_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgfB3.DoWork
        FormularioB3()
    End Sub

    Private Sub bgf4_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgf4.DoWork
        FormularioA4()
    End Sub

    ''' <summary>
    ''' DoWork runs on a thread-pool thread. FormularioC2 catches its own exceptions, so a C2 run
    ''' always ends through the completed handler.
    ''' </summary>
    Private Sub bgfC2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgfC2.DoWork
        FormularioC2()
    End Sub

    ''' <summary>
    ''' When the worker is created on the UI thread, RunWorkerCompleted is raised there, so the
    ''' spinner can be hidden directly.
    ''' </summary>
    Private Sub bgf1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1.RunWorkerCompleted
        cargando1.Visible = False
    End Sub

    Private Sub bgf1_1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1_1.RunWorkerCompleted
        cargando2.Visible = False
    End Sub

    Private Sub bgfb2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgfb2.RunWorkerCompleted
        cargandoB2.Visible = False
    End Sub

    Private Sub bgfB21_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgfB21.RunWorkerCompleted
        cargandob21.Visible = False
    End Sub

    Private Sub bgf4_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf4.RunWorkerCompleted
        cargando4.Visible = False
    End Sub

    Private Sub bgfC2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgfC2.RunWorkerCompleted
        cargandoC2.Visible = False
    End Sub

    Private Function comprobarTablaMunicipios(ByVal mensajes As Boolean) As Boolean
        ' Returns True only when MunicipiosINE has at least one row. An empty table returns False,
        ' and so does any query failure, for example when the table is missing. mensajes decides
        ' whether the reason is shown.
        Dim cmd As New SqlCommand("select top 1 Provincia from MunicipiosINE", db)
        Dim da As New SqlDataAdapter(cmd)
        Dim dt As New DataTable
        Try
            da.Fill(dt)
            If dt.Rows.Count = 0 Then
                If mensajes Then MessageBox.Show("La tabla de municipios INE está vacia", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            If mensajes Then MessageBox.Show("No existe la tabla de municipios INE", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Return True
    End Function

End Class
