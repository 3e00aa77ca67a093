' Loads every subscriber of the current company from SQL Server with its address, tariff, power,
' meter and ICP data, cleans the rows and shows them in a grid, and a toolbar button exports them
' as CSV. On load, sacarabonados fills dtAbonados and a DataView over that table is bound to the
' grid. The refresh button refills the same table and rebinds the view. Export writes whatever
' dtAbonados holds at that moment, so the grid and the file always come from one shared table.
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports System.Text

Public Class frmCambiosGIS

    Dim cmdAbonados As SqlClient.SqlCommand
    Dim daAbonados As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Created once and never replaced, so the view made at load and the CSV export keep working on
    ''' the same object after each refresh.
    ''' </summary>
    Dim dtAbonados As New DataTable
    Dim dvAbonados As New DataView
    Dim fichero As String

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            fichero = AppPath(True) & "puntos_suministros.csv"

            ' Append is False, so each export overwrites the previous file. ASCII encoding writes
            ' any non-ASCII character, such as an accented letter in a name or street, as '?'.
            Using writer As New StreamWriter(fichero, False, Encoding.ASCII)
                ' The Using block disposes the writer even if WriteDataTable throws, and the Catch
                ' then shows the exception message.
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

            ' The view is built only after the fill, so it sees the columns the query created.
            dvAbonados = New DataView(dtAbonados)
            gridPuntos.SetDataBinding(dvAbonados, "", True)
        Catch ex As Exception
            MsgBox("Error Cambios GIS: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every join is a left join from abonados, so a subscriber with no meter, address or tariff
    ''' still appears, with nulls in those columns. A subscriber with several matching meter or ICP
    ''' rows yields several rows, because DISTINCT drops only rows that match in every column. TIPO
    ''' is always empty, and POTENCIA_CONSUMIDA_ANUAL and CIRCUITO are always null. A bajatension of
    ''' 'Si' maps to Baja, 'No' maps to Alta, and any other value maps to empty. An AD of 'A' gives
    ''' ANALOGICO, and anything else, null included, gives DIGITAL.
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

        ' The company code goes in as a typed parameter, not as text joined into the SQL.
        cmdAbonados.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        daAbonados = New SqlClient.SqlDataAdapter
        ' A timeout of zero lets the query run with no time limit.
        cmdAbonados.CommandTimeout = 0
        daAbonados.SelectCommand = cmdAbonados
        ' Clear removes the rows but keeps the columns. Without it, Fill would append a second
        ' copy of every row on refresh, because the table has no primary key.
        dtAbonados.Clear()
        daAbonados.Fill(dtAbonados)

        ' Each row of the table is cleaned in turn. With no rows there is nothing to clean.
        For Each fila As DataRow In dtAbonados.Rows
            ' The two checks together blank both coordinates when either one is the text "0". For
            ' example, X "0" and Y "40.1" both become null. The match is exact, so "0.0" is kept.
            If fila("X").ToString.Trim = "0" Then
                fila("X") = DBNull.Value
                fila("Y") = DBNull.Value
            End If

            If fila("Y").ToString.Trim = "0" Then
                fila("X") = DBNull.Value
                fila("Y") = DBNull.Value
            End If

            ' Whatever the join returned is replaced with an empty string on every row.
            fila("CENTRO_TRANSFORMACION") = ""

            ' ToString turns DBNull into an empty string, so null text columns come out empty
            ' rather than null after this step.
            fila("NOMBRE_TITULAR") = fila("NOMBRE_TITULAR").ToString.Replace("'", "")
            fila("CALLE") = fila("CALLE").ToString.Replace("'", "")
            fila("EXTENSION") = fila("EXTENSION").ToString.Replace("'", "")
            fila("ACLARADOR") = fila("ACLARADOR").ToString.Replace("'", "")
            fila("CIUDAD") = fila("CIUDAD").ToString.Replace("'", "")
            ' A decimal comma becomes a point, and a plain "0" becomes empty. For example, "3,45"
            ' becomes "3.45", "0" becomes "", and null becomes "". A value like "0,00" becomes
            ' "0.00" and is kept.
            fila("POTENCIA_CONTRATADA_P1") = IIf(fila("POTENCIA_CONTRATADA_P1").ToString.Replace(",", ".") <> "0", fila("POTENCIA_CONTRATADA_P1").ToString.Replace(",", "."), "")
            fila("POTENCIA_CONTRATADA_P2") = IIf(fila("POTENCIA_CONTRATADA_P2").ToString.Replace(",", ".") <> "0", fila("POTENCIA_CONTRATADA_P2").ToString.Replace(",", "."), "")
            fila("POTENCIA_CONTRATADA_P3") = IIf(fila("POTENCIA_CONTRATADA_P3").ToString.Replace(",", ".") <> "0", fila("POTENCIA_CONTRATADA_P3").ToString.Replace(",", "."), "")
            fila("MARCA") = fila("MARCA").ToString.Replace("'", "")
            fila("TIPO_CONTADOR") = fila("TIPO_CONTADOR").ToString.Replace("'", "")

            ' SITUACION is cut to its first six characters. For example, "Instalado" becomes
            ' "Instal".
            If fila("SITUACION").ToString.Length > 6 Then
                fila("SITUACION") = fila("SITUACION").ToString.Substring(0, 6)
            End If

            Dim salida As Double
            ' ICP is kept only if it parses as a number no greater than 99. So "63" is kept, while
            ' "100", "ABC" or null become empty. Parsing uses the current culture.
            If Not Double.TryParse(fila("ICP").ToString, salida) Then
                fila("ICP") = ""
            Else
                If salida > 99 Then
                    fila("ICP") = ""
                End If
            End If

            Dim salida2 As Date
            ' An installation date that does not parse becomes DBNull. A revision date that does
            ' not parse becomes an empty string instead.
            If DateTime.TryParse(fila("FECHA_INSTALACION").ToString, salida2) Then
                fila("FECHA_INSTALACION") = salida2
            Else
                fila("FECHA_INSTALACION") = DBNull.Value
            End If

            If DateTime.TryParse(fila("FECHA_REVISION").ToString, salida2) Then
                fila("FECHA_REVISION") = salida2
            Else
                fila("FECHA_REVISION") = ""
            End If

            fila("PROPIEDAD") = fila("PROPIEDAD").ToString.Replace("'", "")
        Next
    End Sub

    ''' <summary>
    ''' sacarabonados refills the same table that dvAbonados wraps. Clearing DataSource and binding
    ''' again makes the grid rebuild from the refreshed rows. If the query fails after Clear has
    ''' run, the grid is left with an empty or partly filled list.
    ''' </summary>
    Private Sub btnActualizar_Click(sender As Object, e As EventArgs) Handles btnActualizar.Click
        Try
            sacarabonados()

            gridPuntos.DataSource = Nothing
            gridPuntos.SetDataBinding(dvAbonados, "", True)

        Catch ex As Exception
            MsgBox("Error cambios GIS al actualizar listado: " & ex.Message)
        End Try
    End Sub
End Class
