' Computes two mod-11 check digits from three account fields, and maps one hour of a given date to
' a numbered tariff period. CALCULA_DC runs the same weighted-sum loop twice over zero-padded
' fourteen-character strings and joins the two digits into one string. PeriodoParaCalendario picks
' the period from the territory and tariff name. When DH is 3 or more, it first asks the
' Calendario table, through the shared connection db and filtered by CodigoEmpresa, whether the
' date is marked as a holiday. PeriodoParaCalendarioNuevoFormato makes the same kind of choice
' from territory and DH alone, with no database access. Both period functions start from 2 and
' show any caught exception in a message box, keeping the value they had reached.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Partial Module Datos

    ''' <summary>
    ''' Returns two characters: first the check digit over Cuenta0 and cuenta1, then the one over
    ''' cuenta3. Each input must hold only digits and fit its pad width of 4, 4 and 10. A longer
    ''' value makes the string longer than the fourteen weights, so Substring fails, and a non-digit
    ''' fails the implicit number conversion. Either error jumps to Error1 and the result is "". The
    ''' ByRef arguments are only read. Example traced below: Cuenta0 "1", cuenta1 "2" and cuenta3
    ''' "5" give "03".
    ''' </summary>
    Public Function CALCULA_DC(ByRef Cuenta0 As String, ByRef cuenta1 As String, ByRef cuenta3 As String) As String
        'REALIZAMOS EL CALCULO

        On Error GoTo Error1

        ' totl receives the first check digit as text and CtlEntOfi the second; the return value
        ' joins them in that order.
        Dim totl As String

        Dim contador As Int16
        Dim multiplicador As String
        Dim resultado As Long

        Dim CtlEntOfi As String = ""

        CALCULA_DC = ""


        ' Reused for both padded strings; each must be exactly fourteen characters so that every
        ' character has a weight.
        Dim cadena As String

        totl = ""

        ' Read as fourteen two-digit weights, one per character of the padded string: the pair
        ' starting at offset 2*i is the weight of character i.
        multiplicador = "0408051001020408051009070306"
        resultado = 0
        ' Six leading zeros plus two four-digit fields make fourteen digits. The zeros add nothing
        ' to the sum, so only the last eight weights matter here. For "1" and "2" the string is
        ' "00000000010002".
        cadena = "000000" & Cuenta0.PadLeft(4, "0") & cuenta1.PadLeft(4, "0")


        ' contador runs 2, 4, ..., 28, so contador - 2 walks the weight offsets 0..26 and contador
        ' / 2 - 1 walks the character positions 0..13. The string-times-string product relies on
        ' implicit conversion to numbers.
        For contador = 2 To Len(cadena) * 2 Step 2
            ' For "00000000010002", position 9 holds 1 with weight 10 and position 13 holds 2 with
            ' weight 06, so resultado ends at 10 + 12 = 22.
            resultado = resultado + (multiplicador.Substring(contador - 2, 2) * cadena.Substring(contador / 2 - 1, 1))
        Next contador
        ' A remainder of 0 or 1 is used as the digit itself; otherwise 11 minus the remainder
        ' gives 2..9, so the digit is always a single character. For 22, 22 Mod 11 = 0 and the
        ' first digit is "0".
        If (resultado Mod 11) < 2 Then
            ' Str puts a leading space before a non-negative number, so Trim is needed to keep the
            ' digit one character wide.
            totl = Trim(Str(resultado Mod 11))
        Else
            totl = Trim(Str(11 - (resultado Mod 11)))
        End If

        ' Four zeros plus the ten-digit field again make fourteen characters, so the same weight
        ' table applies with only its last ten weights mattering. For "5" the string is
        ' "00000000000005".
        cadena = "0000" & cuenta3.PadLeft(10, "0")

        ' Reset so the second digit is not built on the first sum.
        resultado = 0

        ' Same pairing of weights and characters as the first loop. For "00000000000005" only
        ' position 13 counts: 5 times 06 = 30.
        For contador = 2 To Len(cadena) * 2 Step 2
            resultado = resultado + (multiplicador.Substring(contador - 2, 2) * cadena.Substring(contador / 2 - 1, 1))
        Next contador

        ' 30 Mod 11 = 8, so the else branch gives 11 - 8 = 3 and the function returns "0" & "3" =
        ' "03".
        If (resultado Mod 11) < 2 Then
            CtlEntOfi = Str(resultado Mod 11).Trim
        Else
            CtlEntOfi = Str(11 - (resultado Mod 11)).Trim
        End If
        ' Returning here keeps normal flow out of the Error1 handler, which only runs after an
        ' error.
        Return totl & CtlEntOfi
Error1:
        ' Any error is shown to the user and turned into an empty result, so callers get ""
        ' instead of an exception.
        MessageBox.Show(Err.Description, "Welnerio")
        Return ""
    End Function

    ''' <summary>
    ''' Returns the period number for one hour of Fecha. Territories 1, 2 and 3 choose by
    ''' NombreTarifa, territories 4 and 5 choose by DH, and any other territory keeps the default 2.
    ''' Within a Select Case the first matching range wins, so when ranges share an hour (18 To 23
    ''' before 23 To 25) the earlier case takes it. Hours 24 and 25 appear in some ranges, and any
    ''' hour matched by no range falls to Case Else.
    ''' </summary>
    Function PeriodoParaCalendario(Calendario As Integer, Territorio As Integer, DH As Integer, Fecha As Date, Hora As Integer, NombreTarifa As String) As Integer
        'TRATAMIENTO PARA VER SI ES DIA FESTIVO
        Dim esFestivo As Boolean = False
        ' The holiday lookup runs only for DH 3 and above. For lower DH esFestivo stays False, so
        ' the holiday branches below treat every day as a working day. The lookup sits outside the
        ' Try, so a database failure here reaches the caller instead of the message box.
        If DH >= 3 Then
            ' The calendar row is keyed by company, calendar number and the year, month and day of
            ' Fecha; the time part of Fecha plays no role in the lookup.
            Dim cal As New SqlCommand("select cale_ser FROM [Calendario] where cale_emp=@emp and cale_con=@con and cale_año=@anio and cale_mes=@mes and cale_dia=@dia ", db)
            cal.Parameters.AddWithValue("@emp", CodigoEmpresa)
            cal.Parameters.AddWithValue("@con", Calendario)
            cal.Parameters.AddWithValue("@anio", Fecha.Year)
            cal.Parameters.AddWithValue("@mes", Fecha.Month)
            cal.Parameters.AddWithValue("@dia", Fecha.Day)
            ' Opens the shared connection on demand and leaves it open afterwards.
            If db.State <> ConnectionState.Open Then db.Open()
            ' Convert.ToString turns a missing row (Nothing) or DBNull into an empty string, so no
            ' row means no holiday. Only a value equal to "F", ignoring case, marks a holiday.
            If Convert.ToString(cal.ExecuteScalar).ToUpper = "F" Then
                esFestivo = True
            End If
        End If
        ' Default period, kept when no branch below assigns one, such as for an unlisted
        ' territory.
        PeriodoParaCalendario = 2
        Try

            Select Case Territorio
                ' Territory 1 chooses by tariff name; any name not listed falls to the six-period
                ' scheme under Case Else.
                Case 1 'Península
                    Select Case NombreTarifa
                        ' Single-period tariffs give 2 for every hour.
                        Case "20", "21", "20A", "21A"
                            PeriodoParaCalendario = 2
                        Case "20DHA", "21DHA"
                            ' Dates up to and including the one from FechaUltimoDomingoMarzo, or
                            ' after the one from FechaUltimoDomingoOctubre, use the first
                            ' schedule. Dates in between use the second, shifted one hour later.
                            ' Example: a July date at Hora 14 takes the second schedule and gives
                            ' 1, while Hora 13 gives 3.
                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                Select Case Hora
                                    ' Example: a January date at Hora 22 gives 1, and Hora 23
                                    ' gives 3.
                                    Case 13 To 22
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            Else
                                Select Case Hora
                                    Case 14 To 23
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            End If
                        ' Holidays and weekends are period 3 all day. Weekdays give 1 for hours
                        ' 11-14 and 19-22 and 2 otherwise, so 3 never occurs on a working weekday.
                        ' Example: Tuesday at Hora 20 gives 1, at Hora 8 gives 2.
                        Case "20DHS", "21DHS"
                            If esFestivo Then
                                PeriodoParaCalendario = 3
                            Else
                                Select Case Fecha.DayOfWeek
                                    Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                        PeriodoParaCalendario = 3
                                    Case Else
                                        Select Case Hora
                                            Case 11 To 14, 19 To 22 'Horario punta (entre las 11 y las 14, y de las 19 a las 22)
                                                PeriodoParaCalendario = 1
                                            Case Else
                                                PeriodoParaCalendario = 2
                                        End Select
                                End Select
                            End If
                        Case "30A", "31A"
                            ' 30A uses the season split only; 31A, in the else branch, also checks
                            ' holidays and weekends before the season.
                            If NombreTarifa <> "31A" Then
                                ' First-schedule dates give 1 for 19-22 and 2 for 9-18 and 23-25;
                                ' the remaining hours, such as 1-8, give 3.
                                If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                    Select Case Hora
                                        Case 19 To 22
                                            PeriodoParaCalendario = 1
                                        Case 9 To 18, 23 To 25
                                            PeriodoParaCalendario = 2
                                        Case Else
                                            PeriodoParaCalendario = 3
                                    End Select
                                Else
                                    ' Second-schedule dates move the 1 hours to 12-15, with 9-11
                                    ' and 16-25 giving 2.
                                    Select Case Hora
                                        Case 12 To 15
                                            PeriodoParaCalendario = 1
                                        Case 9 To 11, 16 To 25
                                            PeriodoParaCalendario = 2
                                        Case Else
                                            PeriodoParaCalendario = 3
                                    End Select
                                End If
                            Else
                                ' A 31A holiday follows the weekend profile: hours 1-18 give 3 and
                                ' the rest give 2, with no period 1. Example: a holiday at Hora 20
                                ' gives 2.
                                If esFestivo Then
                                    Select Case Hora
                                        Case 1 To 18
                                            PeriodoParaCalendario = 3
                                        Case Else
                                            PeriodoParaCalendario = 2
                                    End Select
                                Else
                                    Select Case Fecha.DayOfWeek
                                        Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                            Select Case Hora
                                                Case 1 To 18
                                                    PeriodoParaCalendario = 3
                                                Case Else
                                                    PeriodoParaCalendario = 2
                                            End Select
                                        Case Else
                                            ' On 31A weekdays the season split applies. In the
                                            ' first schedule Hora 23 matches 18 To 23 first and
                                            ' gives 1, not 2.
                                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                                Select Case Hora
                                                    Case 18 To 23
                                                        PeriodoParaCalendario = 1
                                                    Case 9 To 17, 23 To 25
                                                        PeriodoParaCalendario = 2
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            Else
                                                ' Second-schedule 31A weekdays give 1 for 11-16 and
                                                ' 2 for 9-10 and 17-25; other hours give 3.
                                                Select Case Hora
                                                    Case 11 To 16
                                                        PeriodoParaCalendario = 1
                                                    Case 9 To 10, 17 To 25
                                                        PeriodoParaCalendario = 2
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            End If
                                    End Select
                                End If
                            End If
                        Case Else
                            ' In the six-period scheme, holidays, all of August and weekends are
                            ' period 6 for every hour, so the month cases below never see month 8.
                            If esFestivo OrElse Fecha.Month = 8 OrElse Fecha.DayOfWeek = DayOfWeek.Saturday OrElse Fecha.DayOfWeek = DayOfWeek.Sunday Then
                                PeriodoParaCalendario = 6
                            Else
                                Select Case Hora
                                    ' Hours 1-8 on working days are also 6, so the month tables
                                    ' only decide the remaining hours, 9 and above and also 0.
                                    Case 1 To 8
                                        PeriodoParaCalendario = 6
                                    Case Else
                                        ' Each month except 8 maps to a pair of periods. January,
                                        ' February, December, July and the second half of June use
                                        ' 1/2. September and the first half of June use 3/4. March
                                        ' and November use 4/3. April, May and October are 5 all
                                        ' day.
                                        Select Case Fecha.Month
                                            Case 1, 2, 12
                                                Select Case Hora
                                                    Case 11 To 13, 19 To 21
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 3, 11
                                                Select Case Hora
                                                    Case 9 To 16, 23 To 24
                                                        PeriodoParaCalendario = 4
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            Case 6
                                                ' June is split at day 15: days 1-15 follow the
                                                ' September table and later days the July table.
                                                ' Example: 20 June at Hora 13 gives 1, and 10 June
                                                ' at Hora 13 gives 3.
                                                If Fecha.Day <= 15 Then
                                                    Select Case Hora
                                                        Case 10 To 15
                                                            PeriodoParaCalendario = 3
                                                        Case Else
                                                            PeriodoParaCalendario = 4
                                                    End Select
                                                Else
                                                    Select Case Hora
                                                        Case 12 To 19
                                                            PeriodoParaCalendario = 1
                                                        Case Else
                                                            PeriodoParaCalendario = 2
                                                    End Select
                                                End If
                                            Case 9
                                                Select Case Hora
                                                    Case 10 To 15
                                                        PeriodoParaCalendario = 3
                                                    Case Else
                                                        PeriodoParaCalendario = 4
                                                End Select
                                            Case 7
                                                Select Case Hora
                                                    Case 12 To 19
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 4, 5, 10
                                                PeriodoParaCalendario = 5
                                        End Select
                                End Select
                            End If
                    End Select
                ' Territories 4 and 5 choose by DH instead of tariff name. Their weekend tests use
                ' only the day of the week, even when the holiday lookup above ran.
                Case 4, 5
                    ' DH values not listed here (4, 5 or above 6) keep the default 2.
                    Select Case DH
                        ' DH 1 is single-period and gives 2 for every hour.
                        Case 1
                            PeriodoParaCalendario = 2
                        Case 2
                            ' Same seasonal two-period split as the DHA tariffs: 13-22 or 14-23
                            ' give 1 depending on the date, and every other hour gives 3.
                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                Select Case Hora
                                    Case 13 To 22
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            Else
                                Select Case Hora
                                    Case 14 To 23
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            End If
                        ' Weekends give 3. Weekdays give 1 for 12-15 and 20-23, 2 for 9-11, 16-19
                        ' and 24, and 3 for the rest. Example: Friday at Hora 24 gives 2, at Hora
                        ' 3 gives 3.
                        Case 3
                            Select Case Fecha.DayOfWeek
                                Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                    PeriodoParaCalendario = 3
                                Case Else
                                    Select Case Hora
                                        Case 12 To 15, 20 To 23
                                            PeriodoParaCalendario = 1
                                        Case 9 To 11, 16 To 19, 24
                                            PeriodoParaCalendario = 2
                                        Case Else
                                            PeriodoParaCalendario = 3
                                    End Select
                            End Select
                        Case 6
                            ' Weekends and hours 1-8 give 6. No month is excluded here, so August
                            ' follows the June to October table.
                            If Fecha.DayOfWeek = DayOfWeek.Saturday OrElse Fecha.DayOfWeek = DayOfWeek.Sunday Then
                                PeriodoParaCalendario = 6
                            Else
                                Select Case Hora
                                    Case 1 To 8
                                        PeriodoParaCalendario = 6
                                    Case Else
                                        Select Case Fecha.Month
                                            ' Months 1-3, 11 and 12 give 1 at 12-15 and 20-23 and
                                            ' 2 otherwise. June to October give 3 at the same
                                            ' hours and 4 otherwise. April and May give 5 all day.
                                            Case 1, 2, 3, 11, 12
                                                Select Case Hora
                                                    Case 12 To 15, 20 To 23
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 6, 7, 8, 9, 10
                                                Select Case Hora
                                                    Case 12 To 15, 20 To 23
                                                        PeriodoParaCalendario = 3
                                                    Case Else
                                                        PeriodoParaCalendario = 4
                                                End Select
                                            Case 4, 5
                                                PeriodoParaCalendario = 5
                                        End Select
                                End Select
                            End If
                    End Select
                ' Territory 3 applies, case by case, the same rules as territory 1, including the
                ' holiday checks and the six-period scheme.
                Case 3
                    Select Case NombreTarifa
                        Case "20", "21", "20A", "21A"
                            PeriodoParaCalendario = 2
                        Case "20DHA", "21DHA"
                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                Select Case Hora
                                    Case 13 To 22
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            Else
                                Select Case Hora
                                    Case 14 To 23
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            End If
                        Case "20DHS", "21DHS"
                            If esFestivo Then
                                PeriodoParaCalendario = 3
                            Else
                                Select Case Fecha.DayOfWeek
                                    Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                        PeriodoParaCalendario = 3
                                    Case Else
                                        Select Case Hora
                                            Case 11 To 14, 19 To 22 'Horario punta (entre las 11 y las 14, y de las 19 a las 22)
                                                PeriodoParaCalendario = 1
                                            Case Else
                                                PeriodoParaCalendario = 2
                                        End Select
                                End Select
                            End If
                        Case "30A", "31A"
                            If NombreTarifa <> "31A" Then
                                If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                    Select Case Hora
                                        Case 19 To 22
                                            PeriodoParaCalendario = 1
                                        Case 9 To 18, 23 To 25
                                            PeriodoParaCalendario = 2
                                        Case Else
                                            PeriodoParaCalendario = 3
                                    End Select
                                Else
                                    Select Case Hora
                                        Case 12 To 15
                                            PeriodoParaCalendario = 1
                                        Case 9 To 11, 16 To 25
                                            PeriodoParaCalendario = 2
                                        Case Else
                                            PeriodoParaCalendario = 3
                                    End Select
                                End If
                            Else
                                If esFestivo Then
                                    Select Case Hora
                                        Case 1 To 18
                                            PeriodoParaCalendario = 3
                                        Case Else
                                            PeriodoParaCalendario = 2
                                    End Select
                                Else
                                    Select Case Fecha.DayOfWeek
                                        Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                            Select Case Hora
                                                Case 1 To 18
                                                    PeriodoParaCalendario = 3
                                                Case Else
                                                    PeriodoParaCalendario = 2
                                            End Select
                                        Case Else
                                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                                Select Case Hora
                                                    Case 18 To 23
                                                        PeriodoParaCalendario = 1
                                                    Case 9 To 17, 23 To 25
                                                        PeriodoParaCalendario = 2
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            Else
                                                Select Case Hora
                                                    Case 11 To 16
                                                        PeriodoParaCalendario = 1
                                                    Case 9 To 10, 17 To 25
                                                        PeriodoParaCalendario = 2
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            End If
                                    End Select
                                End If
                            End If
                        Case Else
                            If esFestivo OrElse Fecha.Month = 8 OrElse Fecha.DayOfWeek = DayOfWeek.Saturday OrElse Fecha.DayOfWeek = DayOfWeek.Sunday Then
                                PeriodoParaCalendario = 6
                            Else
                                Select Case Hora
                                    Case 1 To 8
                                        PeriodoParaCalendario = 6
                                    Case Else
                                        Select Case Fecha.Month
                                            Case 1, 2, 12
                                                Select Case Hora
                                                    Case 11 To 13, 19 To 21
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 3, 11
                                                Select Case Hora
                                                    Case 9 To 16, 23 To 24
                                                        PeriodoParaCalendario = 4
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            Case 6
                                                If Fecha.Day <= 15 Then
                                                    Select Case Hora
                                                        Case 10 To 15
                                                            PeriodoParaCalendario = 3
                                                        Case Else
                                                            PeriodoParaCalendario = 4
                                                    End Select
                                                Else
                                                    Select Case Hora
                                                        Case 12 To 19
                                                            PeriodoParaCalendario = 1
                                                        Case Else
                                                            PeriodoParaCalendario = 2
                                                    End Select
                                                End If
                                            Case 9
                                                Select Case Hora
                                                    Case 10 To 15
                                                        PeriodoParaCalendario = 3
                                                    Case Else
                                                        PeriodoParaCalendario = 4
                                                End Select
                                            Case 7
                                                Select Case Hora
                                                    Case 12 To 19
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 4, 5, 10
                                                PeriodoParaCalendario = 5
                                        End Select
                                End Select
                            End If
                    End Select
                ' Territory 2 matches territory 1 except for 30A and 31A, which use one schedule
                ' all year with no season split.
                Case 2
                    Select Case NombreTarifa
                        Case "20", "21", "20A", "21A"
                            PeriodoParaCalendario = 2
                        Case "20DHA", "21DHA"
                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                Select Case Hora
                                    Case 13 To 22
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            Else
                                Select Case Hora
                                    Case 14 To 23
                                        PeriodoParaCalendario = 1
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            End If
                        Case "20DHS", "21DHS"
                            If esFestivo Then
                                PeriodoParaCalendario = 3
                            Else
                                Select Case Fecha.DayOfWeek
                                    Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                        PeriodoParaCalendario = 3
                                    Case Else
                                        Select Case Hora
                                            Case 11 To 14, 19 To 22 'Horario punta (entre las 11 y las 14, y de las 19 a las 22)
                                                PeriodoParaCalendario = 1
                                            Case Else
                                                PeriodoParaCalendario = 2
                                        End Select
                                End Select
                            End If
                        Case "30A", "31A"
                            ' 30A here gives 1 for 19-22 and 2 for 9-18 and 23-25, and 3 for other
                            ' hours, whatever the date.
                            If NombreTarifa <> "31A" Then
                                Select Case Hora
                                    Case 19 To 22
                                        PeriodoParaCalendario = 1
                                    Case 9 To 18, 23 To 25
                                        PeriodoParaCalendario = 2
                                    Case Else
                                        PeriodoParaCalendario = 3
                                End Select
                            Else
                                ' Holidays and weekends for 31A follow the same profile as in
                                ' territory 1: hours 1-18 give 3 and the rest 2.
                                If esFestivo Then
                                    Select Case Hora
                                        Case 1 To 18
                                            PeriodoParaCalendario = 3
                                        Case Else
                                            PeriodoParaCalendario = 2
                                    End Select
                                Else
                                    Select Case Fecha.DayOfWeek
                                        Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                            Select Case Hora
                                                Case 1 To 18
                                                    PeriodoParaCalendario = 3
                                                Case Else
                                                    PeriodoParaCalendario = 2
                                            End Select
                                        Case Else
                                            ' 31A weekdays use one schedule: 18-23 give 1, 9-17
                                            ' and 24-25 give 2, and the rest, including 1-8, give
                                            ' 3. Example: Wednesday at Hora 23 gives 1, at Hora 24
                                            ' gives 2.
                                            Select Case Hora
                                                Case 18 To 23
                                                    PeriodoParaCalendario = 1
                                                Case 9 To 17, 24 To 25
                                                    PeriodoParaCalendario = 2
                                                Case Else
                                                    PeriodoParaCalendario = 3
                                            End Select
                                    End Select
                                End If
                            End If
                        Case Else
                            ' The six-period scheme of territory 2 repeats that of territory 1
                            ' month for month, including August as all-day 6.
                            If esFestivo OrElse Fecha.Month = 8 OrElse Fecha.DayOfWeek = DayOfWeek.Saturday OrElse Fecha.DayOfWeek = DayOfWeek.Sunday Then
                                PeriodoParaCalendario = 6
                            Else
                                Select Case Hora
                                    Case 1 To 8
                                        PeriodoParaCalendario = 6
                                    Case Else
                                        Select Case Fecha.Month
                                            Case 1, 2, 12
                                                Select Case Hora
                                                    Case 11 To 13, 19 To 21
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 3, 11
                                                Select Case Hora
                                                    Case 9 To 16, 23 To 24
                                                        PeriodoParaCalendario = 4
                                                    Case Else
                                                        PeriodoParaCalendario = 3
                                                End Select
                                            Case 6
                                                If Fecha.Day <= 15 Then
                                                    Select Case Hora
                                                        Case 10 To 15
                                                            PeriodoParaCalendario = 3
                                                        Case Else
                                                            PeriodoParaCalendario = 4
                                                    End Select
                                                Else
                                                    Select Case Hora
                                                        Case 12 To 19
                                                            PeriodoParaCalendario = 1
                                                        Case Else
                                                            PeriodoParaCalendario = 2
                                                    End Select
                                                End If
                                            Case 9
                                                Select Case Hora
                                                    Case 10 To 15
                                                        PeriodoParaCalendario = 3
                                                    Case Else
                                                        PeriodoParaCalendario = 4
                                                End Select
                                            Case 7
                                                Select Case Hora
                                                    Case 12 To 19
                                                        PeriodoParaCalendario = 1
                                                    Case Else
                                                        PeriodoParaCalendario = 2
                                                End Select
                                            Case 4, 5, 10
                                                PeriodoParaCalendario = 5
                                        End Select
                                End Select
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' The message box replaces the exception. The function then returns the value assigned
            ' so far, which is 2 if the error came before any branch assigned.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function

    ''' <summary>
    ''' Variant with no tariff name and no holiday lookup: the result depends only on Territorio,
    ''' DH, the weekday, the month, the season split and Hora. Territories 1, 2 and 3 share one set
    ''' of hours, and 4 and 5 use another set with the peak one hour later. Other territories, and
    ''' DH values other than 1, 2, 3 and 6, return 2.
    ''' </summary>
    Function PeriodoParaCalendarioNuevoFormato(Calendario As Integer, Territorio As Integer, DH As Integer, Fecha As Date, Hora As Integer) As Integer

        ' Default kept when no branch assigns a period.
        PeriodoParaCalendarioNuevoFormato = 2
        Try

            Select Case Territorio
                Case 1, 2, 3
                    Select Case DH
                        ' DH 1 is the single-period case and gives 2 for every hour.
                        Case 1
                            PeriodoParaCalendarioNuevoFormato = 2
                        Case 2 '"DHA"
                            ' Season split by the dates from FechaUltimoDomingoMarzo and
                            ' FechaUltimoDomingoOctubre, with the same hours as the DHA tariffs in
                            ' PeriodoParaCalendario.
                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                Select Case Hora
                                    Case 13 To 22
                                        PeriodoParaCalendarioNuevoFormato = 1
                                    Case Else
                                        PeriodoParaCalendarioNuevoFormato = 3
                                End Select
                            Else
                                Select Case Hora
                                    Case 14 To 23
                                        PeriodoParaCalendarioNuevoFormato = 1
                                    Case Else
                                        PeriodoParaCalendarioNuevoFormato = 3
                                End Select
                            End If
                        ' Unlike the DHS tariffs in PeriodoParaCalendario, weekdays here have
                        ' three periods. Hora 11-14 and 19-22 give 1, 9-10, 15-18 and 23-24 give
                        ' 2, and 1-8 or any other value such as 0 or 25 give 3. Example: Monday at
                        ' Hora 16 gives 2, at Hora 5 gives 3.
                        Case 3 'DHS
                            Select Case Fecha.DayOfWeek
                                Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                    PeriodoParaCalendarioNuevoFormato = 3
                                Case Else
                                    Select Case Hora
                                        Case 11 To 14, 19 To 22 'Horario punta (entre las 11 y las 14, y de las 19 a las 22)
                                            PeriodoParaCalendarioNuevoFormato = 1
                                        Case 9 To 10, 15 To 18, 23 To 24
                                            PeriodoParaCalendarioNuevoFormato = 2
                                        Case Else
                                            PeriodoParaCalendarioNuevoFormato = 3
                                    End Select
                            End Select
                        Case 6
                            ' Weekends and hours 1-8 are period 6. August is not special here and
                            ' uses the June to October table.
                            If Fecha.DayOfWeek = DayOfWeek.Saturday OrElse Fecha.DayOfWeek = DayOfWeek.Sunday Then 'sabado o domingo
                                PeriodoParaCalendarioNuevoFormato = 6
                            Else
                                Select Case Hora
                                    Case 1 To 8
                                        PeriodoParaCalendarioNuevoFormato = 6
                                    Case Else
                                        Select Case Fecha.Month
                                            ' Months 1-3, 11 and 12 give 1 at 11-14 and 19-22 and
                                            ' 2 otherwise. June to October give 3 at the same
                                            ' hours and 4 otherwise. April and May give 5 all day.
                                            Case 1, 2, 3, 11, 12
                                                Select Case Hora
                                                    Case 11 To 14, 19 To 22
                                                        PeriodoParaCalendarioNuevoFormato = 1
                                                    Case Else
                                                        PeriodoParaCalendarioNuevoFormato = 2
                                                End Select
                                            Case 6, 7, 8, 9, 10
                                                Select Case Hora
                                                    Case 11 To 14, 19 To 22
                                                        PeriodoParaCalendarioNuevoFormato = 3
                                                    Case Else
                                                        PeriodoParaCalendarioNuevoFormato = 4
                                                End Select
                                            Case 4, 5
                                                PeriodoParaCalendarioNuevoFormato = 5
                                        End Select
                                End Select
                            End If
                    End Select

                ' Territories 4 and 5 use the same structure, with the peak hours moved to 12-15
                ' and 20-23 in the DH 3 and DH 6 tables.
                Case 4, 5
                    Select Case DH
                        Case 1
                            PeriodoParaCalendarioNuevoFormato = 2
                        ' DH 2 has the same hours as the territory 1-3 case.
                        Case 2
                            If Fecha <= FechaUltimoDomingoMarzo(Fecha.Year) OrElse Fecha > FechaUltimoDomingoOctubre(Fecha.Year) Then
                                Select Case Hora
                                    Case 13 To 22
                                        PeriodoParaCalendarioNuevoFormato = 1
                                    Case Else
                                        PeriodoParaCalendarioNuevoFormato = 3
                                End Select
                            Else
                                Select Case Hora
                                    Case 14 To 23
                                        PeriodoParaCalendarioNuevoFormato = 1
                                    Case Else
                                        PeriodoParaCalendarioNuevoFormato = 3
                                End Select
                            End If
                        Case 3
                            Select Case Fecha.DayOfWeek
                                Case DayOfWeek.Sunday, DayOfWeek.Saturday
                                    PeriodoParaCalendarioNuevoFormato = 3
                                Case Else
                                    Select Case Hora
                                        ' Example: Thursday at Hora 24 gives 2 here, while Hora 23
                                        ' gives 1 and Hora 7 gives 3.
                                        Case 12 To 15, 20 To 23 'Horario punta (entre las 12 y las 15, y de las 20 a las 23)
                                            PeriodoParaCalendarioNuevoFormato = 1
                                        Case 9 To 11, 16 To 19, 24
                                            PeriodoParaCalendarioNuevoFormato = 2
                                        Case Else
                                            PeriodoParaCalendarioNuevoFormato = 3
                                    End Select
                            End Select
                        ' Same weekend, early-hour and month grouping as the territory 1-3 DH 6
                        ' table, with 1 or 3 at 12-15 and 20-23.
                        Case 6
                            If Fecha.DayOfWeek = DayOfWeek.Saturday OrElse Fecha.DayOfWeek = DayOfWeek.Sunday Then 'sabado o domingo
                                PeriodoParaCalendarioNuevoFormato = 6
                            Else
                                Select Case Hora
                                    Case 1 To 8
                                        PeriodoParaCalendarioNuevoFormato = 6
                                    Case Else
                                        Select Case Fecha.Month
                                            Case 1, 2, 3, 11, 12
                                                Select Case Hora
                                                    Case 12 To 15, 20 To 23
                                                        PeriodoParaCalendarioNuevoFormato = 1
                                                    Case Else
                                                        PeriodoParaCalendarioNuevoFormato = 2
                                                End Select
                                            Case 6, 7, 8, 9, 10
                                                Select Case Hora
                                                    Case 12 To 15, 20 To 23
                                                        PeriodoParaCalendarioNuevoFormato = 3
                                                    Case Else
                                                        PeriodoParaCalendarioNuevoFormato = 4
                                                End Select
                                            Case 4, 5
                                                PeriodoParaCalendarioNuevoFormato = 5
                                        End Select
                                End Select
                            End If
                    End Select

            End Select
        Catch ex As Exception
            ' Errors are only shown to the user; the caller still receives a period, 2 unless a
            ' branch had already assigned another.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function

End Module
