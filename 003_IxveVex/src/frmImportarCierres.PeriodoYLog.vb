' Turns a reading date into a billing-period key and records a meter's closing readings in the
' TelegestionLogDuplicados table. CalcularPeriodoEnBaseFecha maps a date to a year-and-period
' string for monthly or bimonthly billing. guardarLecturasLog looks up the log row for the
' company, client, meter, year and month, and adds one if none exists. It then copies each tariff
' reading into its period columns and saves through a command builder. Both methods show errors in
' a message box, and the logging method then raises the error again to its caller.
Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

    Private Function CalcularPeriodoEnBaseFecha(ByVal fecha As Date, ByVal Bimestral As Boolean) As String
        On Error GoTo Err_

        Dim mes As Integer, año As Integer

        If Not Bimestral Then
            ' Monthly: a date before the 15th belongs to the previous month, so 2024-01-10 gives
            ' 2023-12 and 2024-01-20 gives 2024-1.
            If fecha.Day < 15 Then

                If fecha.Month = 1 Then
                    mes = 12
                    año = fecha.Year - 1
                Else
                    mes = fecha.Month - 1
                    año = fecha.Year
                End If

            Else
                mes = fecha.Month
                año = fecha.Year
            End If
        Else
            'bimestral
            If fecha.Month Mod 2 = 1 Then
                'mes impar
                If fecha.Day <= 25 Then
                    'mes impar depende del día
                    If fecha.Month = 1 Then
                        ' January up to the 25th falls in the last bimonthly period, 6, of the
                        ' previous year.
                        mes = 6
                        año = fecha.Year - 1
                    Else
                        ' An odd month up to the 25th closes the previous pair: March 20 gives
                        ' (3-1)/2 = 1.
                        mes = (fecha.Month - 1) / 2
                        año = fecha.Year
                    End If

                Else
                    ' After the 25th an odd month starts its own pair: March 28 gives (3+1)/2 = 2.
                    mes = (fecha.Month + 1) / 2
                    año = fecha.Year
                End If
            Else
                ' An even month is the second of its pair, so April gives 2; each division here is
                ' exact, so the Integer assignment loses nothing.
                mes = fecha.Month / 2
                año = fecha.Year
            End If
        End If

        ' The period number is not zero-padded, for example 2024-1.
        CalcularPeriodoEnBaseFecha = año & "-" & mes

        Exit Function
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Execution continues after the failing statement instead of leaving the function.
        Resume Next

    End Function

    Public Sub guardarLecturasLog(ByVal dtLecturas As DataTable, ByVal dtLecturasDis As DataTable, ByVal fechaLectura As Date, ByVal ClienteTraspaso As String, ByVal TipoContrato As Integer, ByVal periodos As Integer, ByVal año As Integer, ByVal mes As Integer, ByVal nombreabonado As String, ByVal concentrador As String, ByVal reemplazada As Boolean)
        On Error GoTo GPS_ERR

        ' The date argument is replaced by FECHAFIN of the first reading row, so dtLecturas must
        ' hold at least one row; that row also supplies the meter serial.
        fechaLectura = dtLecturas.Rows(0)("FECHAFIN").ToString
        Dim fila As DataRow
        Dim dt As New DataTable

        ' Only client and meter are passed as parameters; company, year and month are joined into
        ' the text.
        Dim sql As New SqlClient.SqlCommand("SELECT * FROM TelegestionLogDuplicados WHERE Empresa=" & CodigoEmpresa & " AND Cliente=@Cliente AND Contador=@Contador AND año=" & año & " and mes=" & mes & _
                    "", db)
        sql.Parameters.AddWithValue("@Cliente", ClienteTraspaso)
        sql.Parameters.AddWithValue("@Contador", dtLecturas.Rows(0)("NUMSERIE").ToString)
        Dim da As New System.Data.SqlClient.SqlDataAdapter(sql)

        da.Fill(dt)

        ' With no stored row a new one is added, so afterwards Rows(0) is either the stored row or
        ' the new one, and Update inserts or updates accordingly.
        If dt.Rows.Count = 0 Then
            fila = dt.NewRow
            fila("Empresa") = CodigoEmpresa
            fila("Contador") = dtLecturas.Rows(0)("NUMSERIE").ToString
            fila("Cliente") = ClienteTraspaso
            fila("nombreCliente") = nombreabonado
            fila("concentrador") = concentrador
            fila("FechaCierre") = fechaLectura
            fila("FechaImportacion") = Now
            fila("año") = año
            fila("mes") = mes
            fila("reemplazada") = IIf(reemplazada, "S", "N")
            dt.Rows.Add(fila)

        End If

        For i As Integer = 0 To dtLecturas.Rows.Count - 1

            ' ActivaAbs comes from each reading row, but every Dis value comes from the first row
            ' of dtLecturasDis, which must exist whenever a code from 20 to 26 matches; other
            ' codes are skipped.
            Select Case dtLecturas.Rows(i)("Tarifa")
                Case 20
                    dt.Rows(0)("p2") = dtLecturas.Rows(i)("ActivaAbs")
                    dt.Rows(0)("p2Dis") = dtLecturasDis.Rows(0)("P2ActivaActual")

                Case 21
                    ' With periodos = 1 or contract type 2, tariff 21 goes to p2; otherwise it
                    ' goes to p1.
                    If TipoContrato = 2 OrElse periodos = 1 Then
                        dt.Rows(0)("p2") = dtLecturas.Rows(i)("ActivaAbs")
                        dt.Rows(0)("p2Dis") = dtLecturasDis.Rows(0)("P2ActivaActual")
                    Else
                        dt.Rows(0)("p1") = dtLecturas.Rows(i)("ActivaAbs")
                        dt.Rows(0)("p1Dis") = dtLecturasDis.Rows(0)("P1ActivaActual")
                    End If


                Case 22
                    ' With two periods, tariff 21 fills p1 and tariff 22 fills p3.
                    If periodos = 2 Then
                        dt.Rows(0)("p3") = dtLecturas.Rows(i)("ActivaAbs")
                        dt.Rows(0)("p3Dis") = dtLecturasDis.Rows(0)("P3ActivaActual")
                    Else
                        dt.Rows(0)("p2") = dtLecturas.Rows(i)("ActivaAbs")
                        dt.Rows(0)("p2Dis") = dtLecturasDis.Rows(0)("P2ActivaActual")
                    End If

                Case 23
                    ' Tariff 23 is stored only when there are more than two periods.
                    If periodos > 2 Then
                        dt.Rows(0)("p3") = dtLecturas.Rows(i)("ActivaAbs")
                        dt.Rows(0)("p3Dis") = dtLecturasDis.Rows(0)("P3ActivaActual")
                    End If

                Case 24
                    dt.Rows(0)("p4") = dtLecturas.Rows(i)("ActivaAbs")
                    dt.Rows(0)("p4Dis") = dtLecturasDis.Rows(0)("P4ActivaActual")

                Case 25
                    dt.Rows(0)("p5") = dtLecturas.Rows(i)("ActivaAbs")
                    dt.Rows(0)("p5Dis") = dtLecturasDis.Rows(0)("P5ActivaActual")

                Case 26
                    dt.Rows(0)("p6") = dtLecturas.Rows(i)("ActivaAbs")
                    dt.Rows(0)("p6Dis") = dtLecturasDis.Rows(0)("P6ActivaActual")
            End Select


        Next


        ' The builder derives the insert, update and delete statements from the adapter's select.
        Dim sqlCB As New SqlClient.SqlCommandBuilder(da)

        da.UpdateCommand = sqlCB.GetUpdateCommand
        da.InsertCommand = sqlCB.GetInsertCommand
        da.DeleteCommand = sqlCB.GetDeleteCommand

        da.Update(dt)

        Exit Sub
GPS_ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Raising the error again after the message passes the failure on to the caller.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

End Class
