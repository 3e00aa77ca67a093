' Downloads a yearly MIBGAS spreadsheet into the PRECIOMIBGAS table, then rebuilds one company's
' monthly rows in EFECTOREDUCTORBOE2022 from that table and from monthly averages of
' poolpreciosree. RellenaTablaEfectoReductor reads PRECIOMIBGAS, so DescargaPrecioGAS has to run
' first for the MIBGAS column to be current. Both routines show any error that escapes their inner
' handlers in a message box and do not rethrow it.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Module EfectoReductorBoe2022
    Public Sub DescargaPrecioGAS()
        Try
            Dim Carpeta As String = AppPath(False)
            Dim Fichero As String = ""
            Dim Url As String = ""
            Dim NombrePestaña As String = ""
            ' The whole price table is emptied before the load, so afterwards it holds only the
            ' rows of the file just downloaded.
            Dim cm As New SqlCommand("DELETE FROM PRECIOMIBGAS", db)
            cm.ExecuteNonQuery()
            Dim comandoRee As New SqlCommand("INSERT INTO PRECIOMIBGAS (FECHA, PRECIO) VALUES (@FECHA, @PRECIO)", db)
            comandoRee.Parameters.Add("@FECHA", SqlDbType.DateTime)
            comandoRee.Parameters.Add("@PRECIO", SqlDbType.Decimal)
            ' The 2023 file is used only from February 2023 onward. January 2023, and any year
            ' other than 2023, still download the 2022 file.
            If Now.Year = 2023 AndAlso Now.Month > 1 Then
                Url = "https://www.mibgas.es/es/file-access/MIBGAS_Data_2023.xlsx?path=AGNO_2023/XLS"
            Else
                Url = "https://www.mibgas.es/es/file-access/MIBGAS_Data_2022.xlsx?path=AGNO_2022/XLS"
            End If

            ' The timestamp in the file name gives each run its own local file, so an earlier
            ' download is not overwritten.
            Fichero = Carpeta & "\PreciosMibGas_" & Format(Now, "yyyyMMdd_HHmmss") & ".xlsx"
            My.Computer.Network.DownloadFile(Url, Fichero)
            NombrePestaña = "PGN_RD_10_2022"

            Dim dt As New DataTable
            ' HDR=YES takes the first sheet row as column headers. IMEX=1 reads mixed-type columns
            ' as text, which is why the values are converted when they are assigned below.
            Dim strConnString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Fichero & ";" & "Extended Properties='Excel 12.0;HDR=YES;IMEX=1'"
            Dim da As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & NombrePestaña & "$]", strConnString)
            da.Fill(dt)
            Dim fecha As Date
            Dim precio As Double
            ' Column 0 is the date and column 1 is the price. Rows with an empty date are skipped.
            For i = 0 To dt.Rows.Count - 1
                If dt.Rows(i).Item(0) Is System.DBNull.Value Then
                    Continue For
                End If
                fecha = dt.Rows(i).Item(0)
                precio = dt.Rows(i).Item(1)
                comandoRee.Parameters("@FECHA").Value = fecha
                comandoRee.Parameters("@PRECIO").Value = precio
                comandoRee.ExecuteNonQuery()
            Next

            da.Dispose()
            ' The spreadsheet is deleted only after a successful load. If anything earlier throws,
            ' the file stays in the folder.
            File.Delete(Fichero)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Public Sub RellenaTablaEfectoReductor()
        Try
            'Primero borro los datos de la empresa y los relleno desde el 15/06/2022 hasta este mes
            Dim mandsql As New SqlCommand("DELETE FROM EFECTOREDUCTORBOE2022 WHERE EMPRESA=@EMPRESA", db)
            mandsql.Parameters.AddWithValue("@EMPRESA", CodigoEmpresa)
            mandsql.ExecuteNonQuery()
            Dim mando As New SqlCommand("INSERT INTO EFECTOREDUCTORBOE2022 (EMPRESA, AÑO, MES, TECHOGAS, DIVISORGAS) VALUES (@EMPRESA,@AÑO, @MES, @TECHOGAS, 0.55)", db)
            mando.Parameters.AddWithValue("@EMPRESA", CodigoEmpresa)
            mando.Parameters.Add("@AÑO", SqlDbType.Int)
            mando.Parameters.Add("@MES", SqlDbType.Int)
            mando.Parameters.Add("@TECHOGAS", SqlDbType.Decimal)

            ' CDate parses this string with the current culture. The loop keeps day 15 and adds
            ' one month per pass, so a month is included only once its 15th has been reached. For
            ' example, on 10 March 2023 the inserted rows run from June 2022 to February 2023.
            Dim fecha As Date = CDate("15/06/2022")
            Do While fecha <= Now
                mando.Parameters("@AÑO").Value = fecha.Year
                mando.Parameters("@MES").Value = fecha.Month
                mando.Parameters("@TECHOGAS").Value = DameTechoGas(fecha.Year, fecha.Month)
                mando.ExecuteNonQuery()
                fecha = fecha.AddMonths(1)
            Loop

            'Relleno el resto de la tabla con los datos del OMIE (MDI CAPGAS) y los del MIBGas
            Dim comando As New SqlCommand("select concepto as Concepto,
    year(fecha) as Año, month(fecha) as Mes,
    round(avg((hora1+hora2+hora3+hora4+hora5+hora6+hora7+hora8+hora9+hora10+hora11+hora12+hora13+hora14+hora15+hora16+hora17+hora18+hora19+hora20+hora21+hora22+hora23+hora24)/24),2) as Promedio
from poolpreciosree
where fecha >='15/06/2022'
    and concepto in ('MDI','CAPGAS')
group by concepto, year(fecha), month(fecha)
order by concepto, year(Fecha),month(fecha)", db)
            Dim da As New SqlClient.SqlDataAdapter(comando)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim mandoAux As New SqlCommand("UPDATE EFECTOREDUCTORBOE2022 SET OMIE=@OMIE WHERE AÑO=@AÑO AND MES=@MES", db)
            mandoAux.Parameters.Add("@AÑO", SqlDbType.Int)
            mandoAux.Parameters.Add("@MES", SqlDbType.Int)
            mandoAux.Parameters.Add("@OMIE", SqlDbType.Decimal)
            Dim mandoAuxGas As New SqlCommand("UPDATE EFECTOREDUCTORBOE2022 SET CAPGAS=@CAPGAS, ARTICULO7=@CAPGAS WHERE AÑO=@AÑO AND MES=@MES", db)
            mandoAuxGas.Parameters.Add("@AÑO", SqlDbType.Int)
            mandoAuxGas.Parameters.Add("@MES", SqlDbType.Int)
            mandoAuxGas.Parameters.Add("@CAPGAS", SqlDbType.Decimal)
            Dim mandoMIBGAS As New SqlCommand("UPDATE EFECTOREDUCTORBOE2022 SET MIBGAS=@MIBGAS WHERE AÑO=@AÑO AND MES=@MES", db)
            mandoMIBGAS.Parameters.Add("@AÑO", SqlDbType.Int)
            mandoMIBGAS.Parameters.Add("@MES", SqlDbType.Int)
            mandoMIBGAS.Parameters.Add("@MIBGAS", SqlDbType.Decimal)
            ' The query returns only MDI and CAPGAS rows, so the Else branch handles CAPGAS. That
            ' branch writes the same average to both CAPGAS and ARTICULO7. A failing update is
            ' ignored so the remaining months still run.
            For i = 0 To dt.Rows.Count - 1
                If dt.Rows(i)("concepto") = "MDI" Then
                    mandoAux.Parameters("@AÑO").Value = dt.Rows(i)("AÑO")
                    mandoAux.Parameters("@MES").Value = dt.Rows(i)("mes")
                    mandoAux.Parameters("@omie").Value = dt.Rows(i)("Promedio")
                    Try
                        mandoAux.ExecuteNonQuery()
                    Catch ex As Exception

                    End Try
                Else
                    mandoAuxGas.Parameters("@AÑO").Value = dt.Rows(i)("AÑO")
                    mandoAuxGas.Parameters("@MES").Value = dt.Rows(i)("mes")
                    mandoAuxGas.Parameters("@CAPGAS").Value = dt.Rows(i)("Promedio")
                    Try
                        mandoAuxGas.ExecuteNonQuery()
                    Catch ex As Exception

                    End Try

                End If
            Next
            'relleno los precios del MIBGAS de la tabla PRECIOMIBGAS
            Dim dtAux As New DataTable
            ' The daily MIBGAS prices are averaged per calendar month. A month with no row in
            ' EFECTOREDUCTORBOE2022 is simply not updated.
            Dim comandAux As New SqlCommand("select year(Fecha) as Año, MOnth(fecha) as Mes, round(avg(precio),2) as PRecio from preciomibgas group by year(Fecha),month(Fecha) order by year(Fecha), month(fecha)", db)
            Dim daAux As New SqlDataAdapter(comandAux)
            daAux.Fill(dtAux)

            For i = 0 To dtAux.Rows.Count - 1
                mandoMIBGAS.Parameters("@AÑO").Value = dtAux.Rows(i)("AÑO")
                mandoMIBGAS.Parameters("@MES").Value = dtAux.Rows(i)("mes")
                mandoMIBGAS.Parameters("@MIBGAS").Value = dtAux.Rows(i)("Precio")
                Try
                    mandoMIBGAS.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            Next

            ' This must run after MIBGAS is filled. Example: MIBGAS 100, TECHOGAS 40 and
            ' DIVISORGAS 0.55 give ROUND(60/0.55, 2) = 109.09. A NULL MIBGAS leaves ARTICULO3
            ' NULL.
            Dim mandActualizaCampo3 As New SqlCommand("UPDATE EFECTOREDUCTORBOE2022 SET ARTICULO3=ROUND((MIBGAS-TECHOGAS)/DIVISORGAS,2)", db)
            Try
                mandActualizaCampo3.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            ' This must run after ARTICULO3 is computed, because the sum reads it. If either
            ' operand is NULL, the corresponding sum stays NULL.
            Dim mandActualizaOmieyArti3yyArti7 As New SqlCommand("UPDATE EFECTOREDUCTORBOE2022 SET OMIEYARTICULO3=OMIE+ARTICULO3, OMIEYARTICULO7=OMIE+ARTICULO7", db)
            Try
                mandActualizaOmieyArti3yyArti7.ExecuteNonQuery()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns 40 for every month of 2022, and 45 to 70 in steps of 5 for January to June 2023. Any
    ''' other year or month falls through to the default of 0.
    ''' </summary>
    Private Function DameTechoGas(año As Integer, mes As Integer) As Double
        If año = 2022 Then
            DameTechoGas = 40
        ElseIf año = 2023 Then
            Select Case mes
                Case 1
                    DameTechoGas = 45
                Case 2
                    DameTechoGas = 50
                Case 3
                    DameTechoGas = 55
                Case 4
                    DameTechoGas = 60
                Case 5
                    DameTechoGas = 65
                Case 6
                    DameTechoGas = 70
            End Select
        End If
    End Function

End Module
