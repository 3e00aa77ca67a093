Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports System.Text

''' <summary>
''' Lists the current company's supply points in a grid and lets the user refresh the list or export
''' it to a CSV file.
''' </summary>
Public Class frmCambiosGIS

    Dim cmdAbonados As SqlClient.SqlCommand
    Dim daAbonados As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' The same DataTable is kept for the form's lifetime. Refresh and export both use this
    ''' instance, so it must not be replaced with a new one.
    ''' </summary>
    Dim dtAbonados As New DataTable
    Dim dvAbonados As New DataView
    Dim fichero As String

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            ' Every export writes to the same file name, so earlier exports are overwritten.
            fichero = AppPath(True) & "puntos_suministros.csv"

            ' Passing False means any existing file is overwritten, not appended to. ASCII
            ' encoding turns characters such as ñ or accented vowels in names and streets into
            ' '?'.
            Using writer As New StreamWriter(fichero, False, Encoding.ASCII)
                Rfc4180WriterCV.WriteDataTable(dtAbonados, writer, True)
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub frmCambiosGIS_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            sacarabonados()

            ' The view is created only after the first fill. Later refreshes reuse it because it
            ' still wraps dtAbonados.
            dvAbonados = New DataView(dtAbonados)
            gridPuntos.SetDataBinding(dvAbonados, "", True)
        Catch ex As Exception
            MsgBox("Error Cambios GIS: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the supply points of the current company into dtAbonados. The query aliases become the
    ''' column names that the cleanup below, the grid and the CSV refer to, so renaming an alias
    ''' breaks those lookups.
    ''' </summary>
    Private Sub sacarabonados()
        cmdAbonados = New SqlClient.SqlCommand("select distinct '' as TIPO, " &
                                               "ISNULL(a.Longitud, '') AS X, " &
                                               "ISNULL(a.Latitud, '') AS Y," &
                                               "a.codabonado as CODIGO_CLIENTE, " &
                                               "a.cups as CUP, " &
                                               "a.nombretitular as NOMBRE_TITULAR, " &
                                               "d.nombrecalle as CALLE, " &
                                               "a.numdomicilio as NUMERO," &
                                               "a.extnumerodomici1 as EXTENSION, " &
                                               "a.ampextension1 as ACLARADOR, " &
                                               "a.distripostal as CODIGO_POSTAL, " &
                                               "ciu.[texto-ciudad] as CIUDAD, " &
                                               " t.Descripcion as TARIFA_CONTRATADA, " &
                                               "CONVERT(NVARCHAR,a.pot1) as POTENCIA_CONTRATADA_P1, " &
                                               "CONVERT(NVARCHAR,a.pot2) as POTENCIA_CONTRATADA_P2, " &
                                               "CONVERT(NVARCHAR,a.pot3) as POTENCIA_CONTRATADA_P3, " &
                                               "null as POTENCIA_CONSUMIDA_ANUAL," &
                                               "ten.DESCRIPCION as TIPO_TENSION, " &
                                               "con.fases as FASES, " &
                                               "icp.numero as ICP, " &
                                               "isnull(centros.codigoexterno, '') as CENTRO_TRANSFORMACION, " &
                                               "a.transformador as TRANSFORMADOR," &
                                               "a.cuadro as CUADRO, " &
                                               "a.salida as SALIDA, " &
                                               "null as CIRCUITO," &
                                               "case isnull(a.bajatension,'') when 'Si' then 'Baja' when 'No' then 'Alta' else '' end as ALTA_BAJA_TENSION," &
                                               "con.numero as NUMERO_CONTADOR," &
                                               "MARCAS.Descripcion as MARCA, " &
                                               " con.tipo as TIPO_CONTADOR," &
                                               "con.amperios as AMPERIOS," &
                                               "ten.Descripcion as VOLTIOS," &
                                               "con.fechainstalacion as FECHA_INSTALACION, " &
                                               "con.verifi as FECHA_REVISION, " &
                                               "prop.Descripcion as PROPIEDAD,  " &
                                               " case con.AD when 'A' then 'ANALOGICO' else 'DIGITAL' end as ANALOGICO_DIGITAL, " &
                                               "sit.Descripcion as SITUACION," &
                                               "con.lectoroptico as LECTOR_OPTICO, " &
                                               "con.TipoLectura as TIPO_LECTURA " &
                                               " from abonados a " &
                                               " left join centros on a.empresa = centros.empresa and a.centrotransformacion = centros.codcentro " &
                                               " left join domicilios d on a.domicilio = d.codigo and d.ciudad = a.ciudad " &
                                               " left join ciudadessuministros ciu on a.ciudad = ciu.codigo " &
                                               " left join EstructuraTarifasPeajes t on a.tarifapeaje = t.Tarifa " &
                                               " left join TENSIONSUMINISTRO ten on a.empresa = ten.empresa and a.tension = ten.CODIGO " &
                                               " left join contadores con on a.codabonado = con.abonado and con.tipoaparato = 1 and con.claseaparato = 1 " &
                                               " left join contadores icp on a.codabonado = icp.abonado and icp.tipoaparato = 1 " &
                                               "and (icp.claseaparato = 4 or icp.claseaparato = 5) " &
                                               " left join situacioncontadores as sit on con.empresa = sit.empresa and con.situacion = sit.codigo " &
                                               " left join MARCAS on con.empresa = MARCAS.Empresa and con.marca = MARCAS.Codigo " &
                                               " left join PROPIEDADES prop on con.empresa = prop.Empresa and con.propiedad = prop.Codigo " &
                                               " where a.empresa = @empresa  " &
                                               " order by codabonado", db)

        ' The company code is sent as a parameter, so only that company's supply points are
        ' returned.
        cmdAbonados.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        daAbonados = New SqlClient.SqlDataAdapter
        ' A timeout of 0 removes the time limit, so a slow query blocks the form until it
        ' finishes.
        cmdAbonados.CommandTimeout = 0
        daAbonados.SelectCommand = cmdAbonados
        ' Fill appends rows, and the table has no key. Without this Clear, each refresh would
        ' duplicate every row.
        dtAbonados.Clear()
        daAbonados.Fill(dtAbonados)

        ' This step and those that follow change only the last row in the table. If the query
        ' returns no rows, Rows.Count - 1 is -1 and the indexer throws; the caller's Try reports
        ' that error.
        If dtAbonados.Rows(dtAbonados.Rows.Count - 1)("X").ToString.Trim = "0" Then
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("X") = DBNull.Value
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("Y") = DBNull.Value
        End If

        ' If either coordinate is "0", both X and Y are cleared, so the point never keeps one
        ' coordinate without the other.
        If dtAbonados.Rows(dtAbonados.Rows.Count - 1)("Y").ToString.Trim = "0" Then
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("X") = DBNull.Value
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("Y") = DBNull.Value
        End If

        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("CENTRO_TRANSFORMACION") = ""

        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("NOMBRE_TITULAR") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("NOMBRE_TITULAR").ToString.Replace("'", "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("CALLE") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("CALLE").ToString.Replace("'", "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("EXTENSION") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("EXTENSION").ToString.Replace("'", "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("ACLARADOR") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("ACLARADOR").ToString.Replace("'", "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("CIUDAD") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("CIUDAD").ToString.Replace("'", "")
        ' The decimal comma becomes a dot, for example "3,45" becomes "3.45". A value that is
        ' exactly "0" becomes empty.
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P1") = IIf(dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P1").ToString.Replace(",", ".") <> "0", dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P1").ToString.Replace(",", "."), "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P2") = IIf(dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P2").ToString.Replace(",", ".") <> "0", dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P2").ToString.Replace(",", "."), "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P3") = IIf(dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P3").ToString.Replace(",", ".") <> "0", dtAbonados.Rows(dtAbonados.Rows.Count - 1)("POTENCIA_CONTRATADA_P3").ToString.Replace(",", "."), "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("MARCA") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("MARCA").ToString.Replace("'", "")
        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("TIPO_CONTADOR") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("TIPO_CONTADOR").ToString.Replace("'", "")

        ' Cuts SITUACION to its first 6 characters, for example "Instalado" becomes "Instal".
        If dtAbonados.Rows(dtAbonados.Rows.Count - 1)("SITUACION").ToString.Length > 6 Then
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("SITUACION") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("SITUACION").ToString.Substring(0, 6)
        End If

        Dim salida As Double
        ' ICP is kept only when it parses as a number no greater than 99. Text that does not
        ' parse, and values such as 100, are blanked.
        If Not Double.TryParse(dtAbonados.Rows(dtAbonados.Rows.Count - 1)("ICP").ToString, salida) Then
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("ICP") = ""
        Else
            If salida > 99 Then
                dtAbonados.Rows(dtAbonados.Rows.Count - 1)("ICP") = ""
            End If
        End If

        Dim salida2 As Date
        If DateTime.TryParse(dtAbonados.Rows(dtAbonados.Rows.Count - 1)("FECHA_INSTALACION").ToString, salida2) Then
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("FECHA_INSTALACION") = salida2
        Else
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("FECHA_INSTALACION") = DBNull.Value
        End If

        If DateTime.TryParse(dtAbonados.Rows(dtAbonados.Rows.Count - 1)("FECHA_REVISION").ToString, salida2) Then
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("FECHA_REVISION") = salida2
        Else
            dtAbonados.Rows(dtAbonados.Rows.Count - 1)("FECHA_REVISION") = ""
        End If

        dtAbonados.Rows(dtAbonados.Rows.Count - 1)("PROPIEDAD") = dtAbonados.Rows(dtAbonados.Rows.Count - 1)("PROPIEDAD").ToString.Replace("'", "")
    End Sub

    Private Sub btnActualizar_Click(sender As Object, e As EventArgs) Handles btnActualizar.Click
        Try
            sacarabonados()

            ' The DataSource is cleared first so the grid rebinds to the same view and shows the
            ' reloaded rows.
            gridPuntos.DataSource = Nothing
            gridPuntos.SetDataBinding(dvAbonados, "", True)

        Catch ex As Exception
            MsgBox("Error cambios GIS al actualizar listado: " & ex.Message)
        End Try
    End Sub
End Class
