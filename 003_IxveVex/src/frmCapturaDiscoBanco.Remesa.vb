' Works out the text, amounts, dates and codes for the bank remittance and receipt-collection
' screen, using the form's shared connection `db` and the current company `CodigoEmpresa`. It
' labels a billing period, inserts a remittance header and builds a receipt's N57 reference,
' control digits and barcode; `RestoModulo97` supplies the remainder that the control digits come
' from. It also writes the four planned agenda dates for a returned receipt and moves a date past
' the company calendar's holidays and weekends. Most routines show the error text and carry on
' with the next statement instead of stopping.
Imports System.Data.SqlClient

Partial Public Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the period text followed by " de " and the year. Text stored in FechasPeriodos wins;
    ''' otherwise `Numero` 1 to 6 picks a two-month name, so `Numero` 3 with no stored row gives
    ''' "Mayo-Junio de " plus the year.
    ''' </summary>
    Public Function FPeriodoBueno(ByVal Numero As Byte, ByVal Año As Integer, ByVal CodigoPeriodo As String) As String
        Try
            Dim Texto As String = ""
            Dim Leer As New SqlCommand("Select * from FechasPeriodos where empresa=" & CodigoEmpresa & " and periodo=@periodo and Numero=" & Numero & "", db)
            ' A Nothing period code is sent as an empty string, so the query still runs and
            ' matches only rows whose period is empty.
            Leer.Parameters.AddWithValue("@periodo", If(CodigoPeriodo, ""))
            Dim dar As New SqlDataAdapter(Leer)
            Dim RsLec As New DataTable
            dar.Fill(RsLec)
            If RsLec.Rows.Count <> 0 Then
                ' When a row exists, its text is used even if it is empty, and the built-in month
                ' names are then not consulted.
                If RsLec.Rows(0)!texto.ToString = "" Then
                    Texto = ""
                Else
                    Texto = RsLec.Rows(0)!texto.ToString
                End If
            Else
                ' Numbers outside 1 to 6 leave the text empty, so the result is just " de "
                ' followed by the year.
                Select Case Numero
                    Case 1
                        Texto = "Enero-Febrero"
                    Case 2
                        Texto = "Marzo-Abril"
                    Case 3
                        Texto = "Mayo-Junio"
                    Case 4
                        Texto = "Julio-Agosto"
                    Case 5
                        Texto = "Septiembre-Octubre"
                    Case 6
                        Texto = "Noviembre-Diciembre"
                End Select
            End If

            FPeriodoBueno = Texto & " de " & Año
            Exit Function
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' On any failure the caller gets an empty string after the message, never a partial
            ' label.
            FPeriodoBueno = ""
        End Try


    End Function

    ''' <summary>
    ''' Inserts one remittance header with status "CREADA" for bank `B` and branch `E`, taking its
    ''' number and date from the form's controls.
    ''' </summary>
    Private Sub GrabarRemesa(ByVal B As Integer, ByVal E As Integer, ByVal Total As Double, ByVal TotComision As Double)
        On Error GoTo Err_Remesada
        ' The query only serves to load the table schema so `SqlCommandBuilder` can generate the
        ' INSERT; any rows it loads stay unchanged and are not written back.
        Dim Leer As New SqlCommand("select * from RemesaDevoluciones where Codigo_Empresa=0", db)
        Dim dat As New SqlDataAdapter(Leer)
        Dim com As New SqlCommandBuilder(dat)
        Dim rs As New DataTable
        dat.Fill(rs)

        Dim Obj As DataRow
        Obj = rs.NewRow
        Obj!codigo_empresa = CodigoEmpresa
        Obj!codigo_remesa = txtNRemesa.Text
        Obj!fecha_remesado = dtpFecha.Text
        Obj!CODIGO_BANCO_REMESADO = B
        Obj!CODIGO_SUCURSAL_REMESADO = E
        Obj!SITUACION_REMESADO = "CREADA"
        ' `Importe` and `Importe_euros` both receive the same total rounded to 2 decimals, and the
        ' charged commission always starts at 0.
        Obj!Importe = RoundSys(Total, 2)
        Obj!Importe_euros = RoundSys(Total, 2)
        Obj!comisioncalculada = RoundSys(TotComision, 2)
        Obj!comisioncargada = 0
        rs.Rows.Add(Obj)
        dat.Update(rs)
        Exit Sub
Err_Remesada:
        ' Error -2147217873 is passed over silently and error 5 shows the duplicate-record
        ' message; both, and any other error, resume at the next statement.
        If Err.Number = -2147217873 Then
            Resume Next
        ElseIf Err.Number = 5 Then
            MessageBox.Show("Ya existe un registro en Remesas Devoluciones con los mismos datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Resume Next
        End If
        MsgBox(Err.Description)
        Resume Next
    End Sub

    'Empresa Varios
    Sub DatosN57Varios(ByVal Rs3 As DataRow, ByVal ImporteFactura As Double, ByVal Clave As Long, _
                ByVal CambiarIdenti As Boolean, ByVal Interno As Long, ByVal Cn As SqlConnection)
        ' Fills the receipt row `Rs3` with the issuer NIF, suffix, date code `identi`,
        ' `referencia` and `codigobarras`. `Clave` picks the client field and date source: 1 uses
        ' `fac_cliente`, 2 uses `Codigo_Cliente` and 3 uses `CodAbonado`.
        On Error GoTo Err_Datos
        Dim Sufijo As String
        Dim cadena As String, I As Integer
        Dim Dos As String
        Dim Dig97 As String
        Dim RESTO As Double
        Dim Enteros As String
        Dim Resto9 As Double
        Dim Rs As SqlDataAdapter
        Dim rs2 As DataTable
        Dim cad3 As String


        Dos = ""
        Sufijo = ""

        ' Reads the company record of `Interno`, not of `CodigoEmpresa`. If the record lacks a NIF
        ' or suffix, they stay empty strings.
        Rs = New SqlDataAdapter("Select idioma,ptsredondeo,nif,sufijo,SufijoEspN57,ModoFact,Recargokwh,CalculoEspN57 from Empresa where codigoempresa = " & Val(Interno) & "", db)
        rs2 = New DataTable
        Rs.Fill(rs2)
        If rs2.Rows.Count <> 0 Then
            If IsDBNull(rs2.Rows(0)!nif) = False Then
                Dos = rs2.Rows(0)!nif
            End If
            If IsDBNull(rs2.Rows(0)!sufijo) = False Then
                Sufijo = rs2.Rows(0)!sufijo
            End If
            ' Companies with `CalculoEspN57` = 1 use `SufijoEspN57` instead of the normal suffix
            ' when it is filled in.
            If rs2.Rows(0)!CalculoEspN57 = 1 Then
                If IsDBNull(rs2.Rows(0)!SufijoEspN57) = False Then
                    Sufijo = rs2.Rows(0)!SufijoEspN57
                End If
            End If

        Else
            ' Only the shared `Idioma` field is touched when the company is not found; NIF and
            ' suffix remain empty.
            Idioma = "E"
        End If

        ' This takes the last eight characters of the NIF, or the whole NIF when it is shorter.
        Rs3!nifemisora = Strings.Right(Trim(Dos), 8)
        Rs3!sufijo = Sufijo

        If Clave = 1 Then
            'Vemos si hay o no días de exceso
            Rs = New SqlDataAdapter("Select isnull(DiasLimiteN57,0) as Dias from Empresa where codigoempresa = " & Val(Interno) & " and CalculoEspN57=1", db)
            rs2 = New DataTable
            Rs.Fill(rs2)
            ' A row comes back only for companies with `CalculoEspN57` = 1, and a null day limit
            ' reads as 0 extra days.
            If rs2.Rows.Count <> 0 Then
                'Hay que sumar los dias 
                If IsDBNull(Rs3!Fecha_Factura) = False Then
                    Dim lsuma As Date
                    lsuma = Date.Parse(Rs3!Fecha_Factura)
                    lsuma = lsuma.AddDays(rs2.Rows(0)!Dias)
                    ' `identi` is the date as six digits `ddMMyy`, so the 5th of March of a year
                    ' ending in 24, plus 10 days, becomes "150324". A null date gives "000000".
                    Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                Else
                    If IsDBNull(Rs3!Fecha_Factura) = False Then
                        Dim lsuma As Date

                        lsuma = Date.Parse(Rs3!Fecha_Factura)
                        Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                    Else
                        Rs3!identi = "000000"
                    End If
                End If
            Else
                'No hay exceso
                If IsDBNull(Rs3!Fecha_Factura) = False Then
                    Dim lsuma As Date
                    lsuma = Date.Parse(Rs3!Fecha_Factura)
                    Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                Else
                    Rs3!identi = "000000"
                End If
            End If
        ElseIf Clave = 2 Then
            ' For `Clave` 2, only when `CambiarIdenti` is set can the unpaid date plus the
            ' company's day limit replace the invoice date.
            If CambiarIdenti = False Then
                If IsDBNull(Rs3!Fecha_Factura) = False Then
                    Dim lsuma As Date
                    lsuma = Date.Parse(Rs3!Fecha_Factura)
                    Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                Else
                    Rs3!identi = "000000"
                End If
            Else
                Rs = New SqlDataAdapter("Select isnull(DiasLimiteN57,0) as Dias from Empresa where codigoempresa = " & Val(Interno) & " and CalculoEspN57=1", db)
                rs2 = New DataTable
                Rs.Fill(rs2)
                If rs2.Rows.Count <> 0 Then
                    'Hay que sumar los dias 
                    If IsDBNull(Rs3!Fecha_Impagado) = False Then
                        Dim lsuma As Date
                        lsuma = Date.Parse(Rs3!Fecha_Impagado)
                        lsuma = lsuma.AddDays(rs2.Rows(0)!Dias)
                        Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                    Else
                        If IsDBNull(Rs3!Fecha_Factura) = False Then
                            Dim lsuma As Date
                            lsuma = Date.Parse(Rs3!Fecha_Factura)
                            Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                        Else
                            Rs3!identi = "000000"
                        End If
                    End If
                Else
                    'No hay exceso
                    If IsDBNull(Rs3!Fecha_Factura) = False Then
                        Dim lsuma As Date
                        lsuma = Date.Parse(Rs3!Fecha_Factura)
                        Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
                    Else
                        Rs3!identi = "000000"
                    End If
                End If
            End If
        ElseIf Clave = 3 Then   'B4
            ' `Clave` 3 uses `Fac_fechama` as it is, with no extra days; any other `Clave` leaves
            ' `identi` unchanged.
            If IsDBNull(Rs3!Fac_fechama) = False Then
                Dim lsuma As Date
                lsuma = Date.Parse(Rs3!Fac_fechama)
                Rs3!identi = Format(CDate(lsuma.ToString), "ddMMyy")
            Else
                Rs3!identi = "000000"
            End If
        End If

        ' Builds the amount as cents with no separator by finding the comma in the number's text.
        ' 123.5 becomes "123,5", then "123" plus "50" from "123,50" gives "12350".
        I = InStr(ImporteFactura, ",")
        If I <> 0 Then
            cadena = Mid(ImporteFactura, 1, I - 1)
            cad3 = Mid(Format(ImporteFactura, "#####0.00"), I + 1, 2)
            cadena = cadena + cad3
            Enteros = cadena
        Else
            ' Amounts with no comma in their text get "00" appended, so 45 gives "4500".
            Enteros = ImporteFactura & "00"
        End If

        ' The digit string joins NIF, suffix, client code, date code and cents in that order, and
        ' `RestoModulo97` requires each character to be a digit.
        If Clave = 1 Then
            Dig97 = Rs3!nifemisora + Rs3!sufijo + Rs3!fac_cliente + Rs3!identi + Enteros
        ElseIf Clave = 2 Then
            Dig97 = Rs3!nifemisora + Rs3!sufijo + Rs3!Codigo_Cliente + Rs3!identi + Enteros
        ElseIf Clave = 3 Then
            Dig97 = Rs3!nifemisora + Rs3!sufijo + Rs3!CodAbonado + Rs3!identi + Enteros
        End If
        ' Dig97 is the digit string. Only its remainder by 97 is divided, which gives the same
        ' decimals as the whole quotient. The control digits are 100 minus the
        ' first two decimals of the quotient, so a quotient ending in ,37 gives "63". A quotient
        ' with no decimals gives "00".
        RESTO = RestoModulo97(Dig97) / 97
        ' The quotient becomes text with the current culture, and the two digits after the comma
        ' are read from it.
        cadena = RESTO
        I = InStr(cadena, ",")
        If I <> 0 Then
            Resto9 = Mid$(cadena, I + 1, 2)
        Else
            Resto9 = 0
        End If
        If Resto9 <> 0 Then
            Resto9 = 100 - Resto9
        End If
        Dos = Format(Resto9, "00")
        If Clave = 1 Then
            ' The reference is the client code followed by the two control digits.
            Rs3!referencia = Rs3!fac_cliente & Dos
        ElseIf Clave = 2 Then
            Rs3!referencia = Rs3!Codigo_Cliente & Dos
        ElseIf Clave = 3 Then
            Rs3!referencia = Rs3!CodAbonado & Dos
        End If

        ' The barcode amount is recomputed as the absolute value times 100, so a negative amount
        ' appears without a sign.
        Enteros = Math.Abs(ImporteFactura * 100)

        ' The layout is "90507", then the NIF padded to 8, suffix to 3, reference to 13, date to
        ' 6, amount to 10 and a final "0", 46 characters when no field exceeds its width.
        ' `PadLeft` never cuts a longer field.
        Rs3!codigobarras = "90507" & Rs3!nifemisora.ToString.PadLeft(8, "0") & Rs3!sufijo.ToString.PadLeft(3, "0") & Rs3!referencia.ToString.PadLeft(13, "0") & Rs3!identi.ToString.PadLeft(6, "0") & Enteros.ToString.PadLeft(10, "0") & "0"

        Exit Sub
Err_Datos:
        ' Any failing step is reported and skipped, so later fields may be built from values that
        ' were left unset.
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the digit string's remainder by 97, computed one digit at a time so strings too long
    ''' for a numeric type still work. "1234" goes 1, 12, 26, 70, and 1234 mod 97 is 70.
    ''' </summary>
    Private Function RestoModulo97(ByVal Numero As String) As Integer
        Dim R As Integer = 0
        For Each C As Char In If(Numero, "").Trim
            ' `R` stays below 97, so `R` * 10 + 9 is at most 969 and fits an `Integer`. A
            ' non-digit character makes `CInt` throw.
            R = (R * 10 + CInt(CStr(C))) Mod 97
        Next
        Return R
    End Function

    ''' <summary>
    ''' Writes or updates four RecibosAgenda rows for the receipt: type 1 with the unpaid date and
    ''' invoice data, then 2, 3 and 5 with the planned warning letter, cut-off letter and cut-off
    ''' dates.
    ''' </summary>
    Sub ActualizarFechasPrevistas(ByVal RsImp As DataRow)
        On Error GoTo Err_ActualizarPrevistas
        Dim Leer As New SqlCommand("Select * from RecibosAgenda where empresa=" & CodigoEmpresa & " and NumeroRecibo=@recibo AND TipoRegistro=1 ", db)
        Leer.Parameters.AddWithValue("@recibo", RsImp!Numero_Recibo)
        Dim dat As New SqlDataAdapter(Leer)
        Dim com As New SqlCommandBuilder(dat)
        Dim rs As New DataTable
        dat.Fill(rs)
        Dim Obj As DataRow
        ' Each type acts as an upsert: the first matching row is edited; otherwise a new row is
        ' filled and added before `Update`.
        If rs.Rows.Count = 0 Then
            Obj = rs.NewRow
        Else
            Obj = rs.Rows(0)
        End If

        Obj!Empresa = CodigoEmpresa
        Obj!NumeroRecibo = RsImp!Numero_Recibo
        Obj!TipoRegistro = 1
        Obj!FechaRegistro = RsImp!Fecha_Impagado
        Obj!NumeroDocumento = RsImp!codigo_factura
        Obj!FechaDocumento = RsImp!Fecha_Factura

        ' The return number is copied only when a return exists for the receipt; otherwise an
        ' existing row keeps its old `NumeroControl`. `dtAux` is a form-level table overwritten
        ' here.
        Dim Leer2 As New SqlCommand("Select NumeroDevolucion from DevolucionesRecibos where empresa=" & CodigoEmpresa & " and NumeroRecibo=@recibo", db)
        Leer2.Parameters.AddWithValue("@recibo", RsImp!Numero_Recibo.ToString)
        Dim da As New SqlDataAdapter(Leer2)
        dtAux = New DataTable
        da.Fill(dtAux)
        If dtAux.Rows.Count <> 0 Then
            Obj!NumeroControl = dtAux.Rows(0)!NumeroDevolucion
        End If


        ' `NewRow` does not add the row to the table, so the count is still 0 here for a new
        ' record and the row is added just once.
        If rs.Rows.Count = 0 Then rs.Rows.Add(Obj)
        dat.Update(rs)


        '****
        '2 carta del aviso
        Leer = New SqlCommand("Select * from RecibosAgenda where empresa=" & CodigoEmpresa & " and NumeroRecibo=@recibo AND TipoRegistro=2 ", db)
        ' Each type uses a fresh adapter and command builder, so the later saves do not depend on
        ' the type 1 table.
        Leer.Parameters.AddWithValue("@recibo", RsImp!Numero_Recibo)
        dat = New SqlDataAdapter(Leer)
        com = New SqlCommandBuilder(dat)
        rs = New DataTable
        dat.Fill(rs)
        If rs.Rows.Count = 0 Then
            Obj = rs.NewRow
        Else
            Obj = rs.Rows(0)
        End If

        Obj!Empresa = CodigoEmpresa
        Obj!NumeroRecibo = RsImp!Numero_Recibo
        Obj!TipoRegistro = 2
        Obj!FechaRegistro = RsImp!FechaPrev_CartaAviso
        If rs.Rows.Count = 0 Then rs.Rows.Add(Obj)
        dat.Update(rs)
        '****
        '3 Carta de corte
        Leer = New SqlCommand("Select * from RecibosAgenda where empresa=" & CodigoEmpresa & " and NumeroRecibo=@recibo AND TipoRegistro=3 ", db)
        Leer.Parameters.AddWithValue("@recibo", RsImp!Numero_Recibo)
        dat = New SqlDataAdapter(Leer)
        com = New SqlCommandBuilder(dat)
        rs = New DataTable
        dat.Fill(rs)
        If rs.Rows.Count = 0 Then
            Obj = rs.NewRow
        Else
            Obj = rs.Rows(0)
        End If

        Obj!Empresa = CodigoEmpresa
        Obj!NumeroRecibo = RsImp!Numero_Recibo
        Obj!TipoRegistro = 3
        Obj!FechaRegistro = RsImp!FechaPrev_CartaCorte
        If rs.Rows.Count = 0 Then rs.Rows.Add(Obj)
        dat.Update(rs)
        '****
        '5 Corte
        Leer = New SqlCommand("Select * from RecibosAgenda where empresa=" & CodigoEmpresa & " and NumeroRecibo=@recibo AND TipoRegistro=5 ", db)
        Leer.Parameters.AddWithValue("@recibo", RsImp!Numero_Recibo)
        dat = New SqlDataAdapter(Leer)
        com = New SqlCommandBuilder(dat)
        rs = New DataTable
        dat.Fill(rs)
        If rs.Rows.Count = 0 Then
            Obj = rs.NewRow
        Else
            Obj = rs.Rows(0)
        End If

        Obj!Empresa = CodigoEmpresa
        Obj!NumeroRecibo = RsImp!Numero_Recibo
        Obj!TipoRegistro = 5
        Obj!FechaRegistro = RsImp!FechaPrev_Corte

        If rs.Rows.Count = 0 Then rs.Rows.Add(Obj)
        dat.Update(rs)
        '***************
        Exit Sub
' After an error the routine resumes at the next statement, so the remaining agenda types are
' still attempted.
Err_ActualizarPrevistas:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Moves the date held in column `Campo` of `RsGrabar` forward one day at a time until it lands
    ''' on a working day of the company's lowest-numbered calendar.
    ''' </summary>
    Private Sub ComprobarDias(ByVal RsGrabar As DataRow, ByVal Campo As String, ByVal Fecha As Date)
        On Error GoTo Err_ComprobarDias
        Dim Rs As SqlDataAdapter
        Dim rs2 As DataTable
        Dim Calendario As Long
        Dim Festivo As Boolean

        Rs = New SqlDataAdapter("Select min(cale_con) as Calen from Calendario where cale_emp=" & CodigoEmpresa & " ", db)
        rs2 = New DataTable
        Rs.Fill(rs2)

        ' An aggregate query always returns one row; a company with no calendar gives null, so
        ' calendar 0 is used.
        If IsDBNull(rs2.Rows(0)!Calen) = False Then
            Calendario = rs2.Rows(0)!Calen
        Else
            Calendario = 0
        End If

        Festivo = True

        ' Each pass looks up the current date of the row, which is changed in place, so the next
        ' query checks the following day.
        Do While Festivo = True

            Rs = New SqlDataAdapter("Select * from Calendario where cale_emp=" & CodigoEmpresa & " and Cale_con=" & Calendario & " and cale_año=" & Year(RsGrabar(Campo)) & " and Cale_mes=" & Month(RsGrabar(Campo)) & " and Cale_dia=" & DateAndTime.Day(RsGrabar(Campo)) & "", db)
            rs2 = New DataTable
            Rs.Fill(rs2)

            'Se va sumando 1 dia a la fecha the solución para el cont001 y cont0004.
            'Se comprueba si la fecha es festiva
            If rs2.Rows.Count <> 0 Then
                If IsDBNull(rs2.Rows(0)!Cale_Ser) = False Then
                    ' A day counts as non-working when its service code is "F" or its day name is
                    ' Saturday or Sunday, in any case. A Saturday and Sunday both marked move the
                    ' date to the next day that is not marked.
                    If rs2.Rows(0)!Cale_Ser = "F" Or UCase(rs2.Rows(0)!Cale_dis) = "SABADO" Or UCase(rs2.Rows(0)!Cale_dis) = "DOMINGO" Then
                        'Si festivo pasamos al dia siguiente
                        RsGrabar(Campo) = Date.Parse(RsGrabar(Campo)).AddDays(1)
                    Else
                        Festivo = False
                    End If
                Else
                    Festivo = False
                End If
            Else
                ' Days missing from the calendar, or with a null service code, are taken as
                ' working days and end the loop.
                Festivo = False
            End If
        Loop

        Exit Sub
Err_ComprobarDias:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Class
