' Reads per-company settings that steer invoice XML processing, mostly from ParametrosNetXML by
' company number, plus ParametrosXML by distributor, the Empresa and Periodos tables and the
' hourly CalendarioHoras calendar. Each reader runs one query through the shared Datos.db
' connection, fills a DataTable, reads one column of the first row, and returns a default (0, or 2
' for MesesPeriodo) when no row or a null comes back. Errors go through On Error: they are either
' written with the file name and CUPS under code "CE" or shown in a message box, then execution
' resumes, so the caller gets the default. getTarifaXML is the only one that raises query errors
' to the caller instead. The readers do not depend on each other, so they can be called in any
' order.
Imports C1.Win.C1TrueDBGrid

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports WinSCP
Imports System.Xml.Serialization

Imports SybeVio
Imports DataDis
Partial Public Class FacturasXmlTD
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Returns "" when the subscriber is not found or when the left join finds no tariff (a null
   ''' TarifaXML becomes ""). Callers cannot tell these two cases apart. A query error is raised
   ''' to the caller.
   ''' </summary>
   Function getTarifaXML(ByVal abonado As String, ByVal Anterior As Boolean) As String
      Try
         Dim cuentatarifa As New SqlClient.SqlCommand

         ' Anterior switches to the historical subscriber table, and only rows flagged cambiotd=1
         ' count there.
         If Anterior Then
            cuentatarifa = New SqlClient.SqlCommand("Select tarifas.TarifaXML from [abonados historico] as abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=@empresa and Abonados.codabonado=@abonado and cambiotd=1", Datos.db)
         Else
            cuentatarifa = New SqlClient.SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=@empresa and Abonados.codabonado=@abonado", Datos.db)
         End If
         ' These parameters belong to the first command only; the fallback command built below
         ' needs its own copies.
         cuentatarifa.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
         cuentatarifa.Parameters.AddWithValue("@abonado", abonado)

         Dim tablatarifa As New SqlClient.SqlDataAdapter(cuentatarifa)
         Dim cbuildertarifa As New SqlClient.SqlCommandBuilder(tablatarifa)
         Dim rstarifa As New DataTable

         tablatarifa.Fill(rstarifa)

         ' Fallback for Anterior: if the subscriber has no flagged historical row, the tariff is
         ' taken from the current Abonados row. For example, a subscriber whose tariff never
         ' changed has no cambiotd=1 row, so the second query answers.
         If rstarifa.Rows.Count = 0 And Anterior = True Then
            cuentatarifa = New SqlClient.SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=@empresa and Abonados.codabonado=@abonado", Datos.db)
            cuentatarifa.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
            cuentatarifa.Parameters.AddWithValue("@abonado", abonado)
            ' Fill runs the adapter's SelectCommand, so it must be swapped before the second Fill.
            ' The new rows are added to rstarifa, which is still empty here, so row 0 comes from
            ' the current table.
            tablatarifa.SelectCommand = cuentatarifa
            tablatarifa.Fill(rstarifa)
         End If

         If rstarifa.Rows.Count > 0 Then
            ' Only the first row is read if the join returns more than one tariff.
            Return rstarifa.Rows(0).Item("TarifaXML").ToString()
         Else
            Return ""
         End If

      Catch ex As Exception
         ' Rethrow keeps the original exception and stack. The other readers here swallow errors
         ' instead.
         Throw
      End Try
   End Function

   Function NoGrabarLectura(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal Cups As String) As Integer
      'Nograbarlectura :si esta lo contador es cuando se usa para otros mejoras, si no esta para facturas
      On Error GoTo PROBLEMA
      ' The 0 set here is what callers get when there is no row, the column is null, or any
      ' statement fails. Resume Next continues after the failing statement. For example, if Fill
      ' throws, rs stays empty, the Rows.Count test fails, and 0 is returned.
      NoGrabarLectura = 0
      ' The Integer company number is joined into the SQL text. Methods that use the global
      ' CodigoEmpresa pass it as @empresa instead.
      Dim cuenta As New SqlClient.SqlCommand("select NoGrabarLectura from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         ' A null column gives 0 with no message.
         If rs(0)!NoGRabarLectura IsNot DBNull.Value Then
            NoGrabarLectura = rs(0)!NoGRabarLectura
         End If
      End If
      rs.Dispose()
      Exit Function
' Error handler shared in shape by the readers below. With OcultarMensajesF1 set, the message is
' stored against the file name and CUPS with code "CE" and no dialog appears, so batch runs are
' not stopped by a message box.
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, Cups.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function

   Function FechaLecturaAnteriorF1(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal Cups As String) As Integer
      On Error GoTo PROBLEMA
      ' Same pattern as NoGrabarLectura: 0 when there is no row, a null value or an error.
      ' Otherwise the stored value is converted to Integer.
      FechaLecturaAnteriorF1 = 0
      Dim cuenta As New SqlClient.SqlCommand("select FechaLecturaAnteriorF1 from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!FechaLecturaAnteriorF1 IsNot DBNull.Value Then
            FechaLecturaAnteriorF1 = rs(0)!FechaLecturaAnteriorF1
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, Cups.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function


   Function Extras(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
      On Error GoTo PROBLEMA
      Extras = 0
      ' Null values are filtered in the WHERE clause, so any row returned carries a value, and the
      ' Nothing test below only guards the assignment.
      Dim cuenta As New SqlClient.SqlCommand("select Extras from ParametrosNetXML where empresa=" & Empresa & " and extras is not null", Datos.db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!Extras IsNot Nothing Then
            Extras = rs(0)!Extras
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function


   ''' <summary>
   ''' Returns 1 as soon as any hour on a day in the range maps to Periodo in the calendar, else 0.
   ''' The result is a yes/no flag even though the type is Long.
   ''' </summary>
   Function CalcularHorasPeriodo(ByVal Calendario As Long, ByVal Fecha1 As Date, ByVal Fecha2 As Date, ByVal Tarifa As Long, ByVal Periodo As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Long
      On Error GoTo PROBLEMA
      Dim hora As Integer
      Dim fecha As Date
      CalcularHorasPeriodo = 0
      fecha = Fecha1
      ' The first day checked is the day after Fecha1, and Fecha2 itself is included. For example,
      ' Fecha1 = 1 March and Fecha2 = 3 March checks 2 and 3 March. If Fecha2 is on or before
      ' Fecha1's next day minus one, no query runs and 0 is returned.
      fecha = fecha.AddDays(1)
      While fecha <= Fecha2

         ' One query per day. Calendar, tariff and the year, month and day parts go into the SQL
         ' text, and the company is passed as a parameter.
         Dim cuenta As New SqlClient.SqlCommand("select * from CalendarioHoras where empresa=@empresa and Calendario=" & Calendario & " and Tarifa=" & Tarifa & " and Año=" & fecha.Year & " and Mes= " & fecha.Month & " and Dia=" & fecha.Day & "", db)
         cuenta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
         Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
         Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
         Dim rs As New DataTable
         tabla.Fill(rs)
         If rs.Rows.Count <> 0 Then
            ' Columns Hora1 to Hora24 hold the period number of each hour. Null hours are skipped.
            For hora = 1 To 24
               If rs(0)("Hora" & hora) IsNot DBNull.Value Then
                  If rs(0)("Hora" & hora) = Periodo Then
                     ' The first match ends the search, so later days are not queried.
                     CalcularHorasPeriodo = 1
                     Exit Function
                  End If
               End If
            Next
         End If
         ' Days with no calendar row are passed over without affecting the result.
         fecha = fecha.AddDays(1)
      End While
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      ' Resume Next inside the loop means a failed day query is reported and the loop carries on
      ' with the following statements. For example, a failed Fill leaves rs empty, and the next
      ' day is tried.
      Resume Next
   End Function


   Function PeriodosConsumoCalendario(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
      'NO CREAR TABLA DE PERIODOS ES ADAPTACION, A PARTIR DEL CALENDARIO
      On Error GoTo PROBLEMA
      ' 0 is kept unless a non-null value is stored for this company.
      PeriodosConsumoCalendario = 0
      Dim cuenta As New SqlClient.SqlCommand("select PeriodosConsumoCalendario from ParametrosNetXML where empresa=" & Empresa & " And PeriodosConsumoCalendario Is Not null", db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!PeriodosConsumoCalendario IsNot Nothing Then
            PeriodosConsumoCalendario = rs(0)!PeriodosConsumoCalendario
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function

   Function SinAjustes(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
      'Sin ajustes es para no mirar los ajustes
      On Error GoTo PROBLEMA
      SinAjustes = 0
      ' Same shape as PeriodosConsumoCalendario: nulls are excluded in SQL, and a missing row or
      ' an error leaves 0.
      Dim cuenta As New SqlClient.SqlCommand("select SinAjustes from ParametrosNetXML where empresa=" & Empresa & " And SinAjustes Is Not null", db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!SinAjustes IsNot Nothing Then
            SinAjustes = rs(0)!SinAjustes
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function


   Function F1SepararPotenciaMax(ByVal Nombrefichero As String, ByVal CUPS As String) As Integer
      On Error GoTo PROBLEMA
      F1SepararPotenciaMax = 0
      ' Read from the Empresa table for the global CodigoEmpresa. The method takes no company
      ' argument, so it always follows the logged-in company.
      Dim cuenta As New SqlClient.SqlCommand("select F1SepararPotenciaMax from Empresa where codigoempresa=@empresa", db)
      cuenta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         ' Both Nothing and DBNull are rejected before the Integer conversion.
         If rs(0)!F1SepararPotenciaMax IsNot Nothing And rs(0)!F1SepararPotenciaMax IsNot DBNull.Value Then
            F1SepararPotenciaMax = rs(0)!F1SepararPotenciaMax
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, Nombrefichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function


   Function AltasDirectas(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal Cups As String) As Integer
      On Error GoTo PROBLEMA
      AltasDirectas = 0
      ' A null AltasDirectas gives 0, the same as a missing ParametrosNetXML row.
      Dim cuenta As New SqlClient.SqlCommand("select AltasDirectas from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!AltasDirectas IsNot DBNull.Value Then
            AltasDirectas = rs(0)!AltasDirectas
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, Cups.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function


   Function NoCompararFecha(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
      'Nocomparar :para que no crear la factura cuando la fecha de lectura final de la factura a crear es menor 
      'que la fecha de lectura final de la ultima factura 150916
      On Error GoTo PROBLEMA
      NoCompararFecha = 0
      ' Read like NoCompararLectura: the value is returned as stored, and a missing row, a null
      ' value or an error gives 0.
      Dim cuenta As New SqlClient.SqlCommand("select NoCompararFecha from ParametrosNetXML where empresa=" & Empresa & "", db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!NoCompararFecha IsNot DBNull.Value Then
            NoCompararFecha = rs(0)!NoCompararFecha
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function

   Function CrearContador(ByVal Empresa As Integer) As Integer
      On Error GoTo PROBLEMA
      ' This reader has no NombreFichero or CUPS, and its handler below only resumes. Errors are
      ' neither logged nor shown, and the result stays at 0.
      CrearContador = 0
      Dim cuenta As New SqlClient.SqlCommand("select CrearContador from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!CrearContador IsNot Nothing Then
            CrearContador = rs(0)!CrearContador
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      ' Resumes silently after any failure.
      Resume Next
   End Function


   Function NoCompararLectura(ByVal Empresa As Integer, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
      On Error GoTo PROBLEMA
      ' A missing row, a null value or an error all give 0, so callers cannot distinguish "not
      ' configured" from "set to 0".
      NoCompararLectura = 0
      Dim cuenta As New SqlClient.SqlCommand("select NoCompararLectura from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!NoCompararLectura IsNot DBNull.Value Then
            NoCompararLectura = rs(0)!NoCompararLectura
         End If
      End If
      rs.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function


   Function MesesPeriodo(ByVal Periodo As String, ByVal NombreFichero As String, ByVal CUPS As String) As Integer
      'Solo para peaje
      On Error GoTo PROBLEMA
      ' The default is 2 rather than 0, so a period type with no Periodos row, or an error, yields
      ' 2 months.
      MesesPeriodo = 2
      ' The Periodo string is matched against the tipo column for the current company. Only the
      ' first matching row's meses is used.
      Dim cuenta As New SqlClient.SqlCommand("select * from Periodos where empresa=@empresa And tipo=@tipo", db)
      cuenta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
      cuenta.Parameters.AddWithValue("@tipo", Periodo)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rs As New DataTable
      tabla.Fill(rs)
      If rs.Rows.Count <> 0 Then
         If rs(0)!meses IsNot Nothing Then
            MesesPeriodo = rs(0)!meses
         End If
      End If
      rs.Dispose()

      Exit Function
PROBLEMA:
      ' Uses the unqualified OcultarMensajesF1 and GrabarTablaMensajes and a message box without a
      ' caption. Otherwise it handles errors like the other readers.
      If OcultarMensajesF1 Then
         GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description)
      End If
      Resume Next
   End Function


   Function ConsumoCalculado(ByVal Distribuidora As Long, ByVal NombreFichero As String, ByVal CUPS As String) As Long
      On Error GoTo PROBLEMA
      ' ParametrosXML is keyed by company and distributor, unlike ParametrosNetXML, which has one
      ' row per company. The distributor number is put into the SQL text.
      Dim cuenta As New SqlClient.SqlCommand("Select ConsumoCalculado from ParametrosXML where empresa=@empresa and Distribuidora=" & Distribuidora & "", db)
      cuenta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rsconsultaparametros As New DataTable
      tabla.Fill(rsconsultaparametros)
      If rsconsultaparametros.Rows.Count <> 0 Then
         ' A null column is turned into 0 explicitly here, instead of relying on a preset default.
         If Not IsDBNull(rsconsultaparametros(0)!ConsumoCalculado) Then
            ConsumoCalculado = rsconsultaparametros(0)!ConsumoCalculado
         Else
            ConsumoCalculado = 0
         End If
      Else
         ' No settings row for this distributor also gives 0. If an error occurs, the function
         ' result is never assigned and the Long default of 0 is returned.
         ConsumoCalculado = 0
      End If
      rsconsultaparametros.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function

   Function RectificativaSinAbono(ByVal Distribuidora As Long, ByVal NombreFichero As String, ByVal CUPS As String) As Long
      On Error GoTo PROBLEMA
      ' Same lookup as ConsumoCalculado for the RectificativaSinAbono column. A missing row, a
      ' null value or an error all yield 0.
      Dim cuenta As New SqlClient.SqlCommand("Select RectificativaSinAbono from ParametrosXML where empresa=@empresa and Distribuidora=" & Distribuidora & "", Datos.db)
      cuenta.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
      Dim tabla As New SqlClient.SqlDataAdapter(cuenta)
      Dim cbuilder As New SqlClient.SqlCommandBuilder(tabla)
      Dim rsconsultaparametros As New DataTable
      tabla.Fill(rsconsultaparametros)
      If rsconsultaparametros.Rows.Count <> 0 Then
         If Not IsDBNull(rsconsultaparametros(0)!RectificativaSinAbono) Then
            RectificativaSinAbono = rsconsultaparametros(0)!RectificativaSinAbono
         Else
            RectificativaSinAbono = 0
         End If
      Else
         RectificativaSinAbono = 0
      End If
      rsconsultaparametros.Dispose()
      Exit Function
PROBLEMA:
      If Datos.OcultarMensajesF1 Then
         Datos.GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
      Else
         MessageBox.Show(Err.Description, "Welnerio")
      End If
      Resume Next
   End Function

End Class
