' Builds two semicolon-separated text files from billing data for the year before the current one.
' Formulario1bis makes one line per distinct 20-character CUPS prefix, and Formulario2B makes
' either one line per municipality/province pair with municipal tax or a single summary line. Each
' method first queries its source rows and stops with a warning if there are none. It then drops
' and recreates a working table named by nombretabla1bis or nombretabla2B, loads that table's
' empty schema into a DataTable, fills the DataTable in memory and writes it under AppPath(True).
' Both read CodigoEmpresa and the connection in db, and show any exception in a message box
' instead of rethrowing it.
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a fixed chain of queries for each CUPS prefix and fills one output row from them. A
    ''' prefix is dropped when the detail query is empty or when both receipt lookups find nothing.
    ''' </summary>
    Private Sub Formulario1bis()
        Try
            ' In this method Empresa is used only to build the output file name.
            Dim Empresa As String = CodigoEmpR1(CodigoEmpresa)

            ' The year filter is Now.Year - 1, so a run during 2016 reads 2015 receipts.
            ' left(CUPS,20) merges codes that differ only after the 20th character into one output
            ' row.
            Dim consultaabonados As String = "select distinct(left(CUPS,20)) as CUPS from recibografico WHERE empresa = " & CodigoEmpresa & " AND YEAR(fecha) = " & Now.Year - 1
            Dim comandoabonados As New SqlCommand(consultaabonados, db)
            Dim adaptadorabonados As New SqlDataAdapter(comandoabonados)
            Dim dtabonados As New DataTable
            adaptadorabonados.Fill(dtabonados)
            ' Returning here happens before the drop, so the previous working table and any
            ' earlier output file stay as they were.
            If dtabonados.Rows.Count = 0 Then
                MsgBox("Formulario 1bis - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            ' The drop has its own empty Catch so that a missing table, as on a first run, does
            ' not abort. The CREATE that follows is not guarded, and its failure goes to the outer
            ' Catch.
            Dim Drops As New SqlCommand("Drop table " & nombretabla1bis & "", db)
            Try
                Drops.ExecuteNonQuery()
            Catch
            End Try
            Drops.CommandText = "CREATE TABLE " & nombretabla1bis & _
            " (CUPS nvarchar(22),CINI nvarchar(8), instalacion nvarchar(10), lecturas float, cambio nvarchar(1), baja nvarchar(1), año int)"
            Drops.ExecuteNonQuery()

            ' Selecting from the new, empty table gives a DataTable with the seven declared
            ' columns, which is what tabla.NewRow relies on.
            Dim sqlcomand As New SqlCommand("Select * from " & nombretabla1bis & "", db)
            Dim sqladap As New SqlDataAdapter(sqlcomand)
            Dim tabla As New DataTable
            sqladap.Fill(tabla)
            Dim Actualiza As New SqlCommandBuilder(sqladap)

            For Each FilaAbonado As DataRow In dtabonados.Rows
                Dim NuevaFila As DataRow = tabla.NewRow

                ' The contadores join pins tipoaparato and claseaparato to 1, since empresa -
                ' empresa + 1 is 1 whenever empresa is not NULL. A matching [abonados historico]
                ' row with cambiotd=1 and a receipt date before fechatraspaso overrides acfactura,
                ' the tariff company and tarifapeaje. The column named in fechaAlta is spliced in
                ' as Ainstalacion. Cinstalacion becomes '' when con.instal is not a date.
                Dim consultacontador As String = "SELECT distinct left(recibografico.CUPS,20) as CUPS,m.descripcion,con.telefono, abonados.codabonado," & _
                "(case isnull([abonados historico].empresa,0) when 0 then Abonados.acfactura else [abonados historico].acfactura end) as Acfactura, AD," & _
                " ten.Fases as fases, alq.PrecioActual as alquiler, Abonados.PCKW_AB as potencia, con.numeroserie, tar.Descripcion as tarifa," & _
                " Abonados." & fechaAlta & " as Ainstalacion, (case isdate(con.instal) when 0 then '' else con.instal end) as Cinstalacion " & _
                " FROM recibografico" & _
                " left join abonados on recibografico.empresa=abonados.empresa and recibografico.codabonado=abonados.codabonado" & _
                " left join [abonados historico] on recibografico.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and recibografico.codabonado=[abonados historico].codabonado and recibografico.fecha<[abonados historico].fechatraspaso " & _
                " left join contadores con on Abonados.empresa = con.empresa and con.abonado = Abonados.CodAbonado " & _
                " and abonados.empresa - abonados.empresa +1 = con.tipoaparato and abonados.empresa - abonados.empresa +1 = con.claseaparato " & _
                " left join [TIPOS Alquiler] alq on Abonados.empresa = alq.Empresa and Abonados.TAlqReac = alq.CodAlquiler " & _
                " left join EstructuraTarifasPeajes tar on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end) = tar.Empresa" & _
                " and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end) = tar.Tarifa  " & _
                " left join TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa and ten.CODIGO = Abonados.tensión" & _
                " left join marcas m on con.marca = m.codigo " & _
                " WHERE recibografico.Empresa= " & CodigoEmpresa & " and left(recibografico.cups,20) = @cups AND YEAR(recibografico.fecha) = " & Now.Year - 1 & _
                " group by abonados.codabonado, (case isnull([abonados historico].empresa,0) when 0 then Abonados.acfactura else [abonados historico].acfactura end)," & _
                " AD, recibografico.cups,m.descripcion,con.telefono, ten.Fases, alq.PrecioActual, Abonados.PCKW_AB, con.numeroserie, tar.Descripcion, con.instal, abonados." & fechaAlta & " "

                Dim comandocontador As New SqlCommand(consultacontador, db)
                comandocontador.Parameters.Add("@cups", SqlDbType.NVarChar).Value = FilaAbonado.Item("CUPS")
                Dim adaptadorcontador As New SqlDataAdapter(comandocontador)
                Dim dtcontador As New DataTable
                adaptadorcontador.Fill(dtcontador)
                ' CUPS is set before the skip checks, but a skipped row is never added to tabla,
                ' so it does not appear in the file.
                NuevaFila.Item("CUPS") = FilaAbonado.Item("CUPS")

                ' This query uses the same empresa, CUPS prefix and year filter as the outer list,
                ' and every join is a left join from recibografico, so it returns at least one row
                ' for any non-NULL CUPS. A NULL CUPS matches no row and is left out. Only the first
                ' row is used when there are several.
                If dtcontador.Rows.Count = 0 Then Continue For
                ' All nine inputs come from the first detail row as strings, so a DBNull column
                ' reaches getCINI as an empty string.
                NuevaFila.Item("CINI") = getCINI(dtcontador.Rows(0).Item("alquiler").ToString, dtcontador.Rows(0).Item("potencia").ToString, dtcontador.Rows(0).Item("tarifa").ToString, dtcontador.Rows(0).Item("numeroserie").ToString, dtcontador.Rows(0).Item("fases").ToString, dtcontador.Rows(0).Item("Acfactura").ToString, dtcontador.Rows(0).Item("AD").ToString, dtcontador.Rows(0).Item("descripcion").ToString, dtcontador.Rows(0).Item("Telefono").ToString)
                Dim dia As String = ""
                Dim mes As String = ""
                Dim dtFecha As DateTime
                ' Chooses the month/year written as instalacion. A parsable meter date on or after
                ' 1 January of the current year is replaced by the Ainstalacion date. An earlier
                ' meter date is used itself. An empty meter date falls back to Ainstalacion. A
                ' non-empty meter date that cannot be parsed leaves dia empty. For a run in 2016,
                ' a meter date of 2016-03-10 with Ainstalacion 2009-05-01 gives "05/2009", while a
                ' meter date of 2012-07-20 gives "07/2012".
                If dtcontador.Rows(0).Item("Cinstalacion").ToString <> "" Then
                    If DateTime.TryParse(dtcontador.Rows(0).Item("Cinstalacion").ToString, dtFecha) Then
                        ' "01/01/" reads the same whether the current culture puts the day or the
                        ' month first.
                        If Date.Parse(dtcontador.Rows(0).Item("Cinstalacion")) >= CDate("01/01/" & Now.Year) Then
                            If DateTime.TryParse(dtcontador.Rows(0).Item("Ainstalacion").ToString, dtFecha) Then
                                dia = dtFecha.ToString("MM/yyyy")
                            End If
                        Else
                            If DateTime.TryParse(dtcontador.Rows(0).Item("Cinstalacion").ToString, dtFecha) Then
                                dia = dtFecha.ToString("MM/yyyy")
                            End If
                        End If
                    End If
                Else
                    If DateTime.TryParse(dtcontador.Rows(0).Item("Ainstalacion").ToString, dtFecha) Then
                        dia = dtFecha.ToString("MM/yyyy")
                    End If
                End If


                ' count(*) without GROUP BY always returns exactly one row, even when zero
                ' readings match, so the Rows(0) access further down has a row to read.
                Dim sqlcomanlecturas4 As New SqlCommand("SELECT count(*) as lecturas FROM lecturas WHERE EMPRESA = @empresa AND añolectura = " & Now.Year - 1 & " And codabonado = @abonado ", db)
                sqlcomanlecturas4.Parameters.Add("@abonado", SqlDbType.Int).Value = dtcontador.Rows(0).Item("CodAbonado")
                sqlcomanlecturas4.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                sqlcomanlecturas4.CommandTimeout = 0
                Dim sqladaptlecturas4 As New SqlDataAdapter(sqlcomanlecturas4)
                Dim dtlecturas4 As New DataTable
                sqladaptlecturas4.Fill(dtlecturas4)
                If dtlecturas4.Rows.Count = 0 Then
                End If

                ' First lookup of the last year's receipts, by abonado code and newest reading
                ' period first. If it is empty, a second lookup by CUPS prefix follows, and the
                ' CUPS is skipped only when that one is empty too.
                Dim sqlcomanAB As New SqlCommand("Select r.CUPS, r.cnae, r.pckw_ab, r.potenciafacturar, t.CodigoCNE As tarifa from recibografico r left join TarifasAccesoCNE t On r.empresa = t.Empresa " & _
                " And r.tarifa = t.Codigo where r.empresa=@empresa And CodAbonado=@abonado And year(fecha) = " & Now.Year - 1 & " " & _
                " order by r.bimlectura desc", db)
                sqlcomanAB.Parameters.Add("@abonado", SqlDbType.Int).Value = dtcontador.Rows(0).Item("CodAbonado")
                sqlcomanAB.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                sqlcomanAB.CommandTimeout = 0
                Dim sqladaptAB As New SqlDataAdapter(sqlcomanAB)
                Dim dtAB As New DataTable
                sqladaptAB.Fill(dtAB)
                If dtAB.Rows.Count = 0 Then
                    sqlcomanAB = New SqlCommand("Select r.CUPS, r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE As tarifa from recibografico r left join TarifasAccesoCNE t On r.empresa = t.Empresa " & _
                " And r.tarifa = t.Codigo where r.empresa=@empresa And left(CUPS,20)=@cups And year(fecha) = " & Now.Year - 1 & " " & _
                " order by r.bimlectura desc", db)
                    sqlcomanAB.Parameters.Add("@cups", SqlDbType.NVarChar).Value = FilaAbonado.Item("CUPS").ToString
                    sqlcomanAB.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    sqlcomanAB.CommandTimeout = 0
                    Dim sqladaptAB2 As New SqlDataAdapter(sqlcomanAB)
                    Dim dtAB2 As New DataTable
                    sqladaptAB2.Fill(dtAB2)
                    If dtAB2.Rows.Count = 0 Then
                        Continue For
                    End If
                Else
                End If

                ' Pairs each receipt with its FacturaPeaje row by company, reading year and month,
                ' abonado and invoice number, for the same CUPS prefix and year.
                Dim sqlcomanestruct As New SqlCommand("Select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from recibografico r" & _
                   " inner join FacturaPeaje f On r.empresa=f.empresa " & _
                   " And r.añolectura=f.año And r.bimlectura=f.mes And r.codabonado=f.codabonado And r.numfactura=f.numfactura" & _
                   " where f.empresa=@empresa And left(CUPS,20) = @cups And year(fecha) = " & Now.Year - 1 & " order by Mes desc", db)
                sqlcomanestruct.Parameters.Add("@cups", SqlDbType.NVarChar).Value = FilaAbonado.Item("CUPS").ToString
                sqlcomanestruct.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                sqlcomanestruct.CommandTimeout = 0
                Dim sqladaptestruct As New SqlDataAdapter(sqlcomanestruct)
                Dim dtestruct As New DataTable
                sqladaptestruct.Fill(dtestruct)
                If dtestruct.Rows.Count = 0 Then

                End If

                ' dia may still be "" here, which gives an empty field in the file.
                NuevaFila.Item("instalacion") = dia

                ' Holds the count from the readings query, which becomes a number with three
                ' decimals when written.
                NuevaFila.Item("lecturas") = dtlecturas4.Rows(0).Item("lecturas")

                ' baja is "1" when at least one order of tipo 10 for this abonado was closed
                ' during the target year, and "0" otherwise.
                Dim sqlcomanestruct1 As New SqlCommand("Select * from OrdenesClientes where Empresa = " & CodigoEmpresa & " And tipo = 10 And year(FechaCierre) = " & Now.Year - 1 & " And Abonado = @abonado", db)
                sqlcomanestruct1.Parameters.Add("@abonado", SqlDbType.Int).Value = dtcontador.Rows(0).Item("codabonado")
                Dim sqladaptestruct1 As New SqlDataAdapter(sqlcomanestruct1)
                Dim dtestruct1 As New DataTable
                sqladaptestruct1.Fill(dtestruct1)
                If dtestruct1.Rows.Count > 0 Then
                    NuevaFila.Item("baja") = "1"
                Else
                    NuevaFila.Item("baja") = "0"
                End If

                ' cambio is "1" when the CUPS prefix appears under more than one distinct
                ' NombreAbonado during the year. Two different names give "1", and one name gives
                ' "0".
                sqlcomanestruct1 = New SqlCommand("Select distinct NombreAbonado from ReciboGrafico where Empresa = " & CodigoEmpresa & " And year(fecha) = " & Now.Year - 1 & " And left(cups,20) = @CUPS", db)
                sqlcomanestruct1.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = FilaAbonado.Item("CUPS").ToString
                sqladaptestruct1 = New SqlDataAdapter(sqlcomanestruct1)
                dtestruct1 = New DataTable
                sqladaptestruct1.Fill(dtestruct1)
                If dtestruct1.Rows.Count > 1 Then
                    NuevaFila.Item("cambio") = "1"
                Else
                    NuevaFila.Item("cambio") = "0"
                End If

                NuevaFila.Item("año") = Now.Year - 1

                tabla.Rows.Add(NuevaFila)
            Next

            ' Passing False to StreamWriter overwrites any earlier file. A run in 2016 writes
            ' CIR4_2015_1bis_<Empresa>_2015.txt.
            Dim fic As New StreamWriter(AppPath(True) & "\CIR4_2015_1bis_" & Empresa & "_" & Now.Year - 1 & ".txt", False)

            ' Each line has seven fields in this order:
            ' CUPS;CINI;instalacion;lecturas;cambio;baja;año. DBNull values come out as empty
            ' fields because ToString gives "".
            For Each registro As DataRow In tabla.Rows
                fic.Write(IIf(registro.Item("CUPS").ToString <> "", registro.Item("CUPS").ToString, "") & ";")
                fic.Write(IIf(registro.Item("CINI").ToString <> "", registro.Item("CINI").ToString, "") & ";")
                fic.Write(IIf(registro.Item("instalacion").ToString <> "", registro.Item("instalacion").ToString, "") & ";")
                If registro.Item("lecturas").ToString <> "" Then
                    ' Formats the count with three decimals, so 12 becomes 12.000. Format uses the
                    ' current culture, which decides the decimal separator.
                    fic.Write(IIf(registro.Item("lecturas").ToString <> "", Format(Double.Parse(registro.Item("lecturas")), "0.000"), "") & ";")
                Else
                    fic.Write(";")
                End If
                fic.Write(IIf(registro.Item("cambio").ToString <> "", registro.Item("cambio").ToString, "") & ";")
                fic.Write(IIf(registro.Item("baja").ToString <> "", registro.Item("baja").ToString, "") & ";")

                fic.Write(IIf(registro.Item("año").ToString <> "", registro.Item("año").ToString, "") & vbNewLine)
            Next
            ' Closing the writer flushes the buffered lines to disk.
            fic.Close()

            MessageBox.Show("Formulario 1bis - Fichero creado correctamente", _
                   "Welnerio", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information, _
                    MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                       "Welnerio", _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Error, _
                       MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the 2B file. With rbDiferenciado checked it writes one line per municipality/province
    ''' pair found in last year's municipal tax invoices. Otherwise it writes one line with empty
    ''' location fields.
    ''' </summary>
    Private Sub Formulario2B()
        Try

            Dim Empresa As String = CodigoEmpR1(CodigoEmpresa)
            ' The left joins keep invoices whose town or province has no match, and these give
            ' NULL codes in the distinct list.
            Dim consultarecibos As String = "Select distinct c.CodigoINE As municipio, p.CodigoINE As provincia" & _
            " from ImpuestoMunicipalFacturas i " & _
            " left join Ciudades c On i.Empresa = c.Empresa And i.Poblacion = c.codigo " & _
            " left join Tablaprovincias p On c.empresa = p.[prov-emp] And p.[prov-cod] = c.Provincia " & _
            " where i.Empresa = " & CodigoEmpresa & " And Año = " & Now.Year - 1 & " "
            Dim comandorecibos As New SqlCommand(consultarecibos, db)
            Dim adaptadorrecibos As New SqlDataAdapter(comandorecibos)
            Dim dtrecibos As New DataTable
            adaptadorrecibos.Fill(dtrecibos)

            If dtrecibos.Rows.Count = 0 Then
                MsgBox("Formulario 2B - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            ' Uses the same drop-then-create pattern as Formulario1bis: a failed drop is ignored,
            ' and a failed create goes to the outer Catch.
            Dim Drops As New SqlCommand("Drop table " & nombretabla2B & "", db)
            Try
                Drops.ExecuteNonQuery()
            Catch
            End Try
            ' Mercado is never assigned below. municipio allows 4 characters and provincia 2, so
            ' the values stored must fit those limits.
            Drops.CommandText = "CREATE TABLE " & nombretabla2B & _
            " (Mercado nvarchar(6),COD_DIS nvarchar(6), municipio nvarchar(4), provincia nvarchar(2))"
            Drops.ExecuteNonQuery()


            Dim sqlcomand As New SqlCommand("Select * from " & nombretabla2B & "", db)
            Dim sqladap As New SqlDataAdapter(sqlcomand)
            Dim tabla As New DataTable
            sqladap.Fill(tabla)
            Dim Actualiza As New SqlCommandBuilder(sqladap)
            If rbDiferenciado.Checked Then
                Dim consultarecibos2b As String
                For Each registro As DataRow In dtrecibos.Rows
                    Dim NuevaFila As DataRow

                    ' A SUM without GROUP BY returns exactly one row even when nothing matches,
                    ' with impuesto NULL in that case. Because of that, the Rows.Count > 0 check
                    ' below holds for every pair.
                    consultarecibos2b = "Select round(sum(i.Impuesto),2) As impuesto from ImpuestoMunicipalFacturas i " & _
                    " left join Ciudades c On i.Empresa = c.Empresa And i.Poblacion = c.codigo " & _
                    " left join Tablaprovincias p On c.empresa = p.[prov-emp] And p.[prov-cod] = c.Provincia " & _
                    " where i.Empresa = " & CodigoEmpresa & " And Año = " & Now.Year - 1 & " And c.CodigoINE = @municipio And p.CodigoINE = @provincia "

                    Dim comandorecibos2b As New SqlCommand(consultarecibos2b, db)
                    comandorecibos2b.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = registro.Item("municipio")
                    comandorecibos2b.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = registro.Item("provincia")

                    Dim adaptadorrecibos2b As New SqlDataAdapter(comandorecibos2b)
                    Dim dtrecibos2b As New DataTable
                    adaptadorrecibos2b.Fill(dtrecibos2b)

                    If dtrecibos2b.Rows.Count > 0 Then
                        NuevaFila = tabla.NewRow
                        NuevaFila.Item("COD_DIS") = Empresa
                        ' Only 5- or 6-character codes are passed to getMunicipioINE. A
                        ' 6-character code is cut to its first five characters, so "123456"
                        ' becomes "12345". Any other length leaves municipio as DBNull, which is
                        ' written as an empty field.
                        If registro.Item("municipio").ToString.Length = 5 Then
                            NuevaFila.Item("municipio") = getMunicipioINE(registro.Item("municipio").ToString)

                        ElseIf registro.Item("municipio").ToString.Length = 6 Then
                            NuevaFila.Item("municipio") = getMunicipioINE(registro.Item("municipio").ToString.Substring(0, 5))

                        End If
                        ' Only a 5-character province code is used, cut to its first two
                        ' characters, so "12345" becomes "12". Any other length leaves the field
                        ' empty.
                        If registro.Item("provincia").ToString.Length = 5 Then
                            NuevaFila.Item("provincia") = registro.Item("provincia").ToString.Substring(0, 2)
                        End If

                        tabla.Rows.Add(NuevaFila)
                    End If

                Next
            Else
                ' Totals the tax of all the year's invoices for the company. As an ungrouped
                ' aggregate it returns one row, so one summary line is always added.
                Dim consultarecibos2b As String = "Select round(sum(i.Impuesto),2) As impuesto from ImpuestoMunicipalFacturas i " & _
                    " left join Ciudades c On i.Empresa = c.Empresa And i.Poblacion = c.codigo " & _
                    " left join Tablaprovincias p On c.empresa = p.[prov-emp] And p.[prov-cod] = c.Provincia " & _
                    " where i.Empresa = " & CodigoEmpresa & " And Año = " & Now.Year - 1 & ""
                Dim comandorecibos2b As New SqlCommand(consultarecibos2b, db)

                Dim adaptadorrecibos2b As New SqlDataAdapter(comandorecibos2b)
                Dim dtrecibos2b As New DataTable
                adaptadorrecibos2b.Fill(dtrecibos2b)

                If dtrecibos2b.Rows.Count > 0 Then

                    Dim NuevaFila As DataRow = tabla.NewRow
                    NuevaFila.Item("COD_DIS") = Empresa
                    NuevaFila.Item("municipio") = ""
                    NuevaFila.Item("provincia") = ""
                    tabla.Rows.Add(NuevaFila)
                End If

            End If

            ' The file name follows the 1bis pattern with 2B, and any earlier file is overwritten.
            Dim fic As New StreamWriter(AppPath(True) & "\CIR4_2015_2B_" & Empresa & "_" & Now.Year - 1 & ".txt", False)

            For Each registro As DataRow In tabla.Rows
                ' The leading separator leaves the first field empty, so each line reads
                ' ;COD_DIS;municipio;provincia.
                fic.Write(";")
                fic.Write(IIf(registro.Item("COD_DIS").ToString <> "", registro.Item("COD_DIS").ToString, "") & ";")
                fic.Write(IIf(registro.Item("municipio").ToString <> "", registro.Item("municipio").ToString, "") & ";")
                fic.Write(IIf(registro.Item("provincia").ToString <> "", registro.Item("provincia").ToString, "") & vbNewLine)
            Next
            fic.Close()

            MessageBox.Show("Formulario 2B - Fichero creado correctamente", _
                   "Welnerio", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information, _
                    MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' Any exception from the queries, the table rebuild or the file writing ends the
            ' method here with only its message shown.
            MessageBox.Show(ex.Message, _
                       "Welnerio", _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Error, _
                       MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
