' Reads per-company billing settings for the invoice form from SQL Server. Each method runs its
' own parameterized query on the shared connection db, filtered by Datos.CodigoEmpresa, and keeps
' no state between calls. Three methods each read one column of the company's Empresa row and
' return True only when it holds 1. FacturarReactiva instead maps a tariff through two lookup
' tables and defaults to True. HistoricoCierresFacturacion and FacturarReactiva rethrow errors,
' while DevolucionRegularizadora and MensajeGlobalFacturaF1Existente swallow them and return
' False.
Imports System.Data.SqlClient
Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reactive energy is billed by default. Only an explicit "N" setting for the tariff turns it
    ''' off. Any exception is passed on to the caller.
    ''' </summary>
    Function FacturarReactiva(Tarifa As String, Fecha As Date) As Boolean
        ' Assigning the function name sets the default result, which every path that does not
        ' reach the "N" check returns unchanged.
        FacturarReactiva = True
        Try
            ' The string literal is converted to a Date at run time; dates before it skip both
            ' queries and return True.
            If Fecha < "07/10/2018" Then
            Else
                ' The tariff string from the XML is first mapped to an internal Codigo; no
                ' matching row leaves the result True.
                Dim Consulta As New SqlCommand("Select Codigo from TarifasAccesoCNE where empresa=@Empresa and TarifaXML=@Tarifa ", db)
                Consulta.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                Consulta.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = Tarifa

                Dim SQLTarifaAcceso As New SqlDataAdapter(Consulta)
                Dim DServicios As New DataTable
                SQLTarifaAcceso.Fill(DServicios)
                If DServicios.Rows.Count = 0 Then

                Else

                    Dim ConsultaReactiva As New SqlCommand("Select FacturarReactiva from TarifasML where empresa=@Empresa and TarifaML=@Tarifa ", db)
                    ConsultaReactiva.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    ' The parameter is typed Int because it carries the mapped Codigo from the
                    ' first query, not the XML tariff text.
                    ConsultaReactiva.Parameters.Add("@Tarifa", SqlDbType.Int).Value = DServicios.Rows(0).Item("Codigo")
                    Dim SQLFacturarReactiva As New SqlDataAdapter(ConsultaReactiva)
                    Dim DFacturarReactiva As New DataTable
                    SQLFacturarReactiva.Fill(DFacturarReactiva)
                    If DFacturarReactiva.Rows.Count = 0 Then
                    Else
                        ' A missing TarifasML row or a NULL setting both fall through to the
                        ' default True.
                        If DFacturarReactiva.Rows(0).Item("FacturarReactiva") Is DBNull.Value Then
                        Else
                            ' DataTable column lookup ignores case here, so the differing
                            ' capitalisation still finds the column; any value other than "N"
                            ' keeps True.
                            If DFacturarReactiva.Rows(0).Item("FacturarREactiva") = "N" Then
                                FacturarReactiva = False
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A bare Throw passes the original exception on with its stack trace intact.
            Throw
        End Try


    End Function

    ''' <summary>
    ''' The closure history flag is read from the Empresa row of the current company. Only a stored
    ''' value of 1 returns True. No row or a NULL returns False; an exception is passed on to the caller.
    ''' </summary>
    Function HistoricoCierresFacturacion() As Boolean
        ' False is the default for no row, a NULL or any value other than 1.
        HistoricoCierresFacturacion = False
        Try
            Dim Consulta As New SqlCommand("Select HistoricoCierresFacturacion from Empresa where codigoempresa=@Empresa  ", db)
            Consulta.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim SqlParametros As New SqlDataAdapter(Consulta)
            Dim DtParametros As New DataTable
            SqlParametros.Fill(DtParametros)
            If DtParametros.Rows.Count = 0 Then

            Else
                If DtParametros.Rows.Count <> 0 Then
                    If DtParametros.Rows(0).Item("HistoricoCierresFacturacion") Is DBNull.Value Then
                    Else
                        ' A stored 0 or 2, for example, both leave the result False.
                        If DtParametros.Rows(0).Item("HistoricoCierresFacturacion") = 1 Then
                            HistoricoCierresFacturacion = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the DevolucionRegularizadora column of the current company's Empresa row and returns
    ''' True only for a stored 1. No row, a NULL or another value returns False, and because the
    ''' Catch is empty any query error also returns False instead of reaching the caller.
    ''' </summary>
    Function DevolucionRegularizadora() As Boolean
        DevolucionRegularizadora = False
        Try
            Dim Consulta As New SqlCommand("Select DevolucionRegularizadora from Empresa where codigoempresa=@Empresa  ", db)
            Consulta.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim SqlParametros As New SqlDataAdapter(Consulta)
            Dim DtParametros As New DataTable
            SqlParametros.Fill(DtParametros)
            If DtParametros.Rows.Count = 0 Then

            Else
                If DtParametros.Rows.Count <> 0 Then
                    If DtParametros.Rows(0).Item("DevolucionRegularizadora") Is DBNull.Value Then
                    Else
                        If DtParametros.Rows(0).Item("DevolucionRegularizadora") = 1 Then
                            DevolucionRegularizadora = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Reads the MensajeGlobalFacturaF1Existente column of the current company's Empresa row in the
    ''' same way and returns True only for a stored 1. The empty Catch means a failed query yields
    ''' False, just like a missing row or a NULL.
    ''' </summary>
    Function MensajeGlobalFacturaF1Existente() As Boolean
        MensajeGlobalFacturaF1Existente = False
        Try
            Dim Consulta As New SqlCommand("Select MensajeGlobalFacturaF1Existente from Empresa where codigoempresa=@Empresa  ", db)
            Consulta.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim SqlParametros As New SqlDataAdapter(Consulta)
            Dim DtParametros As New DataTable
            SqlParametros.Fill(DtParametros)
            If DtParametros.Rows.Count = 0 Then

            Else
                If DtParametros.Rows.Count <> 0 Then
                    If DtParametros.Rows(0).Item("MensajeGlobalFacturaF1Existente") Is DBNull.Value Then
                    Else
                        If DtParametros.Rows(0).Item("MensajeGlobalFacturaF1Existente") = 1 Then
                            MensajeGlobalFacturaF1Existente = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
End Class
