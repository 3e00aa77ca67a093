' Reads settings and customer data from the database for the invoice import. It covers a
' customer's tariff code, on/off flags from ParametrosNetXML, per-distributor flags from
' ParametrosXML, a month count per period, and whether a calendar period occurs between two dates.
' Each lookup builds its own command on the shared connection db, fills a new DataTable and reads
' only the first row, so the methods share no state and can be called in any order. When no row is
' found they give 0, except MesesPeriodo, which gives 2, and getTarifaXML, which gives an empty
' string. getTarifaXML passes errors up; the others catch them with an On Error handler and resume
' at the next statement.
Imports IxveVex.ModificarFacturasV2
Imports System.Xml
Imports System.Math
Imports IxveVex.Facturas
Imports IxveVex.ModuloFunciones


Partial Public Class FacturasXmlV3
    Inherits Form

    ''' <summary>
    ''' With Anterior set, the tariff is looked up first in the customer history table, limited to
    ''' rows with cambioV3=1, and then in the current customer table if that finds nothing. The left
    ''' join keeps the customer row even when no tariff matches, and TarifaXML is then DBNull.
    ''' </summary>
    Public Function getTarifaXML(ByVal abonado As String, ByVal Anterior As Boolean) As String

        ' A failed read is passed on to the caller. A customer with no tariff gives "".
        Try
            Dim sqlCom As New SqlClient.SqlCommand
            If Anterior Then
                ' The company comes from the global CodigoEmpresa and the customer code is passed
                ' as the @abonado parameter, so callers supply only the customer and the Anterior
                ' choice.
                sqlCom = New SqlClient.SqlCommand("Select tarifas.TarifaXML from [abonados historico] as abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=" & CodigoEmpresa & " and Abonados.codabonado=@abonado and cambioV3=1", db)
            Else
                sqlCom = New SqlClient.SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=" & CodigoEmpresa & " and Abonados.codabonado=@abonado", db)
            End If
            sqlCom.Parameters.AddWithValue("@abonado", abonado)
            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
            Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataTable

            sqlDA.Fill(sqlDS)

            ' This second Fill adds its rows to the same table. It only runs when the first query
            ' returned no rows, so afterwards the table holds only rows from the current table.
            If sqlDS.Rows.Count = 0 And Anterior Then
                sqlCom = New SqlClient.SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=" & CodigoEmpresa & " and Abonados.codabonado=@abonado", db)
                ' The adapter is reused by swapping its SelectCommand, so the new command needs
                ' its own @abonado parameter.
                sqlCom.Parameters.AddWithValue("@abonado", abonado)
                sqlDA.SelectCommand = sqlCom
                sqlDA.Fill(sqlDS)
            End If

            If sqlDS.Rows.Count > 0 Then
                ' When several rows match, only the first one's TarifaXML is returned.
                Return sqlDS.Rows(0).Item("TarifaXML").ToString
            Else
                Return ""
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Reads the NoGrabarLectura flag for the given company from ParametrosNetXML. The file name
    ''' and CUPS are used only to label an error message.
    ''' </summary>
    Function NoGrabarLectura(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal Cups As String) As Integer
        ' _F 1
        'Si es 1 no guarda las lecturas
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select NoGrabarLectura from ParametrosNetXML where empresa=" & Empresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        ' With no settings row for the company, Exit Function returns the Integer default of the
        ' function, which is 0.
        If sqlDS.Rows.Count = 0 Then Exit Function
        ' A NULL column gives 0 with no message.
        If sqlDS(0)("NoGRabarLectura") Is DBNull.Value = False Then devuelve = sqlDS(0)("NoGRabarLectura")

        sqlDS.Dispose()

        Return devuelve
' The On Error statement sends any runtime error here. With OcultarMensajesF1 set, the error text
' is stored with the file name, the CUPS and the code "CE"; otherwise it is shown in a message
' box. Resume Next then continues with the statement after the one that failed.
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, Cups.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function
    ''' <summary>
    ''' Same lookup and error handling as NoGrabarLectura, for the FechaLecturaAnteriorF1 column of
    ''' ParametrosNetXML.
    ''' </summary>
    Function FechaLecturaAnteriorF1(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal Cups As String) As Integer
        ' _F 1
        'Si es 1 no compara fechas de las lecturas de facturacion 
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select FechaLecturaAnteriorF1 from ParametrosNetXML where empresa=" & Empresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        ' This lookup checks DBNull, so a NULL setting gives 0 with no message.
        If sqlDS(0)("FechaLecturaAnteriorF1") Is DBNull.Value = False Then devuelve = sqlDS(0)("FechaLecturaAnteriorF1")

        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, Cups.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function
    ''' <summary>
    ''' Reads the Extras setting for the given company. The query leaves out rows whose Extras is
    ''' NULL, so a company with a NULL setting gets no row and the result is 0.
    ''' </summary>
    Function Extras(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
        'Consumos extras Periodos Consump_Periods periodo = “EA” Value_consump (1-6)
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select Extras from ParametrosNetXML where empresa=" & Empresa & " and extras is not null", db)


        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        ' Because of the IS NOT NULL filter in the query, the value read here is never DBNull.
        If sqlDS(0)("Extras") Is Nothing = False Then devuelve = sqlDS(0)("Extras")

        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function

    ''' <summary>
    ''' Returns 1 if any hour in the days after Fecha1, up to and including Fecha2, belongs to
    ''' Periodo in the given calendar and tariff. Otherwise it returns 0. Every day in the range is
    ''' checked against its own CalendarioHoras row.
    ''' </summary>
    Function CalcularHorasPeriodo(ByVal Calendario As Long, ByVal Fecha1 As DateTime, ByVal Fecha2 As DateTime, ByVal Tarifa As Long, ByVal Periodo As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Long
        On Error GoTo Err_P
        Dim devuelve As Long = 0
        Dim i As Integer
        Dim Fecha As DateTime = Fecha1
        ' Checking starts the day after Fecha1. For example, with Fecha1 on 1 March and Fecha2 on
        ' 3 March, both at midnight, the days checked are 2 and 3 March. If Fecha2 is not after
        ' Fecha1, no day is checked and the result is 0.
        Fecha = Fecha.AddDays(1)
        Do While Fecha <= Fecha2
            ' One query per day, keyed by the current company, calendar, tariff and the day's
            ' year, month and day.
            Dim sqlCom As New SqlClient.SqlCommand("select * from CalendarioHoras where empresa=" & CodigoEmpresa & " and Calendario=" & Calendario & " and Tarifa=" & Tarifa & " and Año=" & Fecha.Year & " and Mes= " & Fecha.Month & " and Dia=" & Fecha.Day & "", db)

            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
            Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataTable

            sqlDA.Fill(sqlDS)

            ' A nonzero row count converts to True. Only the first row for the day is examined.
            If sqlDS.Rows.Count Then
                i = 1
                ' Columns Hora1 to Hora24 each hold the period assigned to one hour of the day.
                ' The loop stops when i reaches 25, so exactly those 24 columns are read, and NULL
                ' hours are skipped.
                Do Until i = 25
                    If sqlDS(0)("Hora" & i) Is DBNull.Value = False Then
                        If sqlDS(0)("Hora" & i) = Periodo Then
                            ' The method returns on the first hour whose period equals Periodo, so
                            ' the result is a yes/no flag, not a count of hours.
                            devuelve = 1
                            Return devuelve
                        End If
                    End If

                    i = i + 1
                Loop
            End If
            Fecha = Fecha.AddDays(1)
        Loop

        Return devuelve
Err_P:

        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve

    End Function

    ''' <summary>
    ''' Reads PeriodosConsumoCalendario for the given company. As with Extras, the query leaves out
    ''' NULL values, so no row and a NULL setting both give 0.
    ''' </summary>
    Function PeriodosConsumoCalendario(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
        'Accedemos a los periodos de Consumo su fecha inicial y final
        'pero los periodos de calendario NO SE
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select PeriodosConsumoCalendario from ParametrosNetXML where empresa=" & Empresa & " And PeriodosConsumoCalendario Is Not null", db)


        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        If sqlDS(0)("PeriodosConsumoCalendario") Is Nothing = False Then devuelve = sqlDS(0)("PeriodosConsumoCalendario")

        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve

    End Function

    ''' <summary>
    ''' Reads SinAjustes for the given company, with the same IS NOT NULL filter and 0 result as
    ''' Extras.
    ''' </summary>
    Function SinAjustes(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
        'Los calculos se hacen directamente sin comprobaciones ni ajustes
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select SinAjustes from ParametrosNetXML where empresa=" & Empresa & " And SinAjustes Is Not null", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        If sqlDS(0)("SinAjustes") Is Nothing = False Then devuelve = sqlDS(0)("SinAjustes")

        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve
    End Function

    ''' <summary>
    ''' Reads the flag from the Empresa table for the global CodigoEmpresa rather than from
    ''' ParametrosNetXML, which is why no company is passed in.
    ''' </summary>
    Function F1SepararPotenciaMax(ByVal Nombrefichero As String, ByVal CUPS As String) As Integer
        On Error GoTo Err_P

        Dim devuelve As Integer = 0

        Dim sqlCom As New SqlClient.SqlCommand("select F1SepararPotenciaMax from Empresa where codigoempresa=" & CodigoEmpresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        ' Checking for both Nothing and DBNull means a NULL column gives 0 without going to the
        ' error handler.
        If sqlDS(0)("F1SepararPotenciaMax") Is Nothing = False And sqlDS(0)("F1SepararPotenciaMax") Is DBNull.Value = False Then devuelve = sqlDS(0)("F1SepararPotenciaMax")

        sqlDS.Dispose()

        Return devuelve

Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, Nombrefichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If

        Resume Next
        Return devuelve
    End Function

    ''' <summary>
    ''' Same lookup as NoGrabarLectura, for the AltasDirectas column. A NULL value gives 0.
    ''' </summary>
    Function AltasDirectas(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal Cups As String) As Integer

        ' _F 1     las facturas en el XML van en el ciclist como titular y no como tercero facturacion de otra
        'Si es 1 , cuando la factura llega en el xml como la información al revés sólo hay altas directas
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select AltasDirectas from ParametrosNetXML where empresa=" & Empresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        If sqlDS(0)("AltasDirectas") Is DBNull.Value = False Then devuelve = sqlDS(0)("AltasDirectas")
        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, Cups.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function
    ''' <summary>
    ''' Same lookup as NoGrabarLectura, for the NoCompararFecha column. A NULL value gives 0.
    ''' </summary>
    Function NoCompararFecha(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select NoCompararFecha from ParametrosNetXML where empresa=" & Empresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        If sqlDS(0)("NoCompararFecha") Is DBNull.Value = False Then devuelve = sqlDS(0)("NoCompararFecha")
        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function

    ''' <summary>
    ''' Reads the CrearContador flag for the given company. It takes no file name or CUPS, and its
    ''' handler only resumes, so an error here is neither logged nor shown.
    ''' </summary>
    Function CrearContador(ByVal Empresa As Integer) As Integer

        ' _F 1
        'Si es 1 y no existe el contador lo crea automaticamente
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select CrearContador from ParametrosNetXML where empresa=" & Empresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        If sqlDS(0)("CrearContador") Is Nothing = False Then devuelve = sqlDS(0)("CrearContador")
        sqlDS.Dispose()

        Return devuelve
Err_P:
        Resume Next
        Return devuelve
    End Function
    ''' <summary>
    ''' Same lookup as NoGrabarLectura, for the NoCompararLectura column. A NULL value gives 0.
    ''' </summary>
    Function NoCompararLectura(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
        ' _F 1
        'Si es 1 no compara las fechas de las lecturas
        On Error GoTo Err_P
        Dim devuelve As Integer = 0
        Dim sqlCom As New SqlClient.SqlCommand("select NoCompararLectura from ParametrosNetXML where empresa=" & Empresa & "" & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Exit Function
        If sqlDS(0)("NoCompararLectura") Is DBNull.Value = False Then devuelve = sqlDS(0)("NoCompararLectura")
        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function
    ''' <summary>
    ''' Looks up the Periodos row of the current company whose tipo equals Periodo and returns its
    ''' meses value. When no row matches, the starting value of 2 is returned.
    ''' </summary>
    Function MesesPeriodo(ByVal Periodo As String, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
        ' _S
        'devuelve los meses de cada periodo
        On Error GoTo Err_P
        Dim devuelve As Integer = 2
        Dim sqlCom As New SqlClient.SqlCommand("select * from Periodos where empresa=" & CodigoEmpresa & " And tipo=@tipo", db)
        ' A Nothing Periodo is sent as an empty string, so the parameter always has a value.
        sqlCom.Parameters.AddWithValue("@tipo", If(Periodo, ""))

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then Return devuelve
        If sqlDS(0)("meses") Is Nothing = False Then devuelve = sqlDS(0)("meses")
        sqlDS.Dispose()

        Return devuelve
Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description)
        End If
        Resume Next
        Return devuelve

    End Function

    ''' <summary>
    ''' Reads ConsumoCalculado from ParametrosXML for the current company and the given distributor,
    ''' as a Long. No matching row and a NULL column both give 0.
    ''' </summary>
    Function ConsumoCalculado(ByVal Distribuidora As Long, ByVal NombreFichero As String, ByVal CUPS As String) As Long

        ' _S
        On Error GoTo Err_P
        Dim devuelve As Long

        Dim sqlCom As New SqlClient.SqlCommand("Select ConsumoCalculado from ParametrosXML where empresa=" & CodigoEmpresa & " and Distribuidora=" & Distribuidora & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then
            devuelve = 0
        Else
            ' The IsDBNull check keeps a NULL column from reaching the conversion to Long.
            If IsDBNull(sqlDS(0)("ConsumoCalculado")) = False Then
                devuelve = sqlDS(0)("ConsumoCalculado")
            Else
                devuelve = 0
            End If
        End If
        sqlDS.Dispose()
        Return devuelve

Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function

    ''' <summary>
    ''' Same shape as ConsumoCalculado, for the RectificativaSinAbono column of ParametrosXML. No
    ''' row or a NULL value gives 0.
    ''' </summary>
    Function RectificativaSinAbono(ByVal Distribuidora As Long, ByVal NombreFichero As String, ByVal CUPS As String) As Long

        ' _S
        On Error GoTo Err_P
        Dim devuelve As Long

        Dim sqlCom As New SqlClient.SqlCommand("Select RectificativaSinAbono from ParametrosXML where empresa=" & CodigoEmpresa & " and Distribuidora=" & Distribuidora & "", db)

        Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCom)
        Dim sqlCB As New SqlClient.SqlCommandBuilder(sqlDA)
        Dim sqlDS As New DataTable

        sqlDA.Fill(sqlDS)

        If sqlDS.Rows.Count = 0 Then
            devuelve = 0
        Else
            If IsDBNull(sqlDS(0)("RectificativaSinAbono")) = False Then
                devuelve = sqlDS(0)("RectificativaSinAbono")
            Else
                devuelve = 0
            End If
        End If
        sqlDS.Dispose()
        Return devuelve

Err_P:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MessageBox.Show(Err.Description, "Welnerio")
        End If
        Resume Next
        Return devuelve


    End Function

End Class
