' Decides whether an invoice goes to the IESA platform, uploads its XML there, and reads company
' and distributor-invoice data from the SQL database. IESA needs both the company's fixed key and
' the customer's IESA flag to return True, and ContinuarIESA then logs in with the company's
' stored credentials and sends the XML with the token it gets back. Empresa loads the company's
' identity fields and resolves its province from the city. FacturaDistribuidora loads one invoice
' row and derives its REE aggregation code through ObtenerAgregacionREE. Every query runs on the
' shared connection db and is filtered by the current company code.
Imports System.Data.SqlClient
Imports System.Xml

Partial Public Class FacturaE
    ''' <summary>
    ''' Returns True only when the company's ClaveSybeVio equals the fixed key and the customer
    ''' has IESA = 1. Any error is shown and leaves False.
    ''' </summary>
    Private Function IESA(cliente As Long) As Boolean
        '3080 - Nueva funcionalidad
        Try
            IESA = False

            ' The isnull wrappers make a NULL key never match, so a company with no key is treated
            ' as not enabled.
            Dim cmd As New SqlClient.SqlCommand("Select ClaveSybeVio  from empresa where codigoempresa=@Empresa and isnull(ClaveSybeVio,'')=@Clave  ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Clave", SqlDbType.NVarChar).Value = "IESAAP25TD3PL1"
            Dim DA As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            DA.Fill(dt)
            If dt.Rows.Count <> 0 Then

                ' This query runs only when the company check found a row, so a customer flag
                ' alone never enables IESA; a NULL flag counts as 0.
                Dim cmd2 As New SqlClient.SqlCommand("Select IESA  from abonados where empresa=@Empresa and codabonado=@cliente and isnull(IESA,0)=1  ", db)
                cmd2.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                cmd2.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
                Dim Da2 As New SqlClient.SqlDataAdapter(cmd2)
                Dim dt2 As New DataTable
                Da2.Fill(dt2)
                If dt2.Rows.Count <> 0 Then
                    IESA = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function
    ''' <summary>
    ''' Gets the result in two remote steps: Login returns XML holding a message_token, and that
    ''' token is passed with the invoice XML to EnviarFactura. Nothing is sent when the company row
    ''' or either credential is missing.
    ''' </summary>
    Private Sub ContinuarIESA(XML As String)
        '3080 - Nueva Funcionalidad
        Try

            Dim UsuarioIESA, ClaveIESA As String


            Dim cmd As New SqlClient.SqlCommand("Select UsuarioIESA,ClaveIESA  from empresa where codigoempresa=@Empresa   ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

            Dim DA As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            DA.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' DBNull columns leave the variable unset instead of throwing on conversion.
                If dt.Rows(0)("Usuarioiesa") IsNot System.DBNull.Value Then UsuarioIESA = dt.Rows(0)("Usuarioiesa")
                If dt.Rows(0)("ClaveIESA") IsNot System.DBNull.Value Then ClaveIESA = dt.Rows(0)("ClaveIESA")
            Else
                Exit Sub
            End If
            ' In Visual Basic an unset string compares equal to "", so a NULL or empty user or key
            ' ends the upload here.
            If UsuarioIESA = "" Or ClaveIESA = "" Then
                Exit Sub
            End If

            Dim TuComu As New SybeVio.SybeVioC
            ' ServicePointManager is process-wide, so this forces TLS 1.2 for every later
            ' connection in the application, not only this one.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
            Dim r As SybeVio.SybeVioWS.CLResponseMessageNew = TuComu.Login(UsuarioIESA, ClaveIESA, "https://integration.sybevio.com/ws/IESACSWebServices.ServerWebServices.svc")

            ' A non-zero login code ends the method with no message shown.
            If r.code.Equals("0") Then

                Dim xelement_result As XElement = XElement.Parse(r.data)
                ' First() throws when the element is absent; the Catch below then shows that error
                ' instead of continuing.
                Dim msg_res As String = xelement_result.Descendants("message_token").First().Value


                Dim res As SybeVio.SybeVioWS.CLResponseMessageNew = TuComu.EnviarFactura(msg_res, XML, "https://integration.sybevio.com/ws/IESACSWebServices.ServerWebServices.svc")

                If res.code.Equals("0") Then

                    Dim xelement_result2 As XElement = XElement.Parse(res.data)
                    Dim result As String = xelement_result2.Descendants("result").First().Value

                    ' A result of "0" is taken as success and shows nothing; any other result
                    ' shows the platform's own message text.
                    If result = "0" Then

                    Else
                        MessageBox.Show(xelement_result2.Descendants("message").First().Value, "Welnerio")
                    End If
                Else
                    ' This message covers a failed transport call, as opposed to a platform
                    ' rejection reported through the result element above.
                    MessageBox.Show("Ha habido algún error en la subida del fichero a la plataforma IESA", "Welnerio")
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Company identity used in the electronic invoice, filled once by the constructor; the
    ''' properties only return the loaded values.
    ''' </summary>
    Public Class Empresa
        Public strNombre As String
        Public strNIF As String
        Public strCP As String
        Public strCiudad As String
        Public strDomicilio As String
        Public strProvincia As String
        ''' <summary>
        ''' Keeps the raw company row so the blank-field check and the field assignments read the
        ''' same data.
        ''' </summary>
        Private dtEmpresa As DataTable = New DataTable()

        Public Sub New()

            'Vamos a comprobar que no hay ningún campo de empresa en blanco
            Dim strSQL As String = "select NombreEmpresa, NIF, CodPostal, ciudad, domicilio from Empresa where CodigoEmpresa = @Empresa"

            Dim sqlComm As SqlCommand = New SqlCommand(strSQL, db)
            sqlComm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            sqlComm.CommandTimeout = 0
            Dim dataAdapt As SqlDataAdapter = New SqlDataAdapter(sqlComm)
            dataAdapt.Fill(dtEmpresa)

            ' Checks every selected column in order and stops at the first NULL or blank one, so
            ' the message names just that field. The fields and province are then left unset.
            For idx As Integer = 0 To dtEmpresa.Columns.Count - 1
                If dtEmpresa(0)(idx) Is DBNull.Value OrElse dtEmpresa(0)(idx).ToString().Trim() = "" Then
                    System.Windows.Forms.MessageBox.Show("En la tabla Empresa de su base de datos falta información para el campo " & dtEmpresa.Columns(idx).ColumnName & ". No se puede crear factura electrónica sin él. Por favor, rellénelo antes de ningún otro proceso.", "Welnerio")
                    Exit Sub
                End If
            Next

            ' Column positions follow the SELECT order: name, NIF, postcode, city, address.
            strNombre = dtEmpresa(0)(0)
            strNIF = dtEmpresa(0)(1)
            strCP = dtEmpresa(0)(2)
            strCiudad = dtEmpresa(0)(3)
            strDomicilio = dtEmpresa(0)(4)

            ' The city is compared with LIKE, so a stored city containing wildcard characters can
            ' match more than one row; ExecuteScalar keeps the first column of the first row.
            strSQL = "select [prov-nom] from tablaprovincias t inner join ciudades c on t.[prov-emp] = c.empresa AND t.[prov-cod]= c.Provincia where t.[prov-emp] = @Empresa and c.[texto-ciudad] LIKE @Ciudad"
            sqlComm = New SqlCommand(strSQL, db)
            sqlComm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            sqlComm.Parameters.Add("@Ciudad", SqlDbType.NVarChar).Value = strCiudad

            ' The placeholder is used when no province matches or its name is NULL.
            If sqlComm.ExecuteScalar() Is Nothing OrElse sqlComm.ExecuteScalar() Is DBNull.Value Then
                strProvincia = "Pendiente determinar"
            Else
                strProvincia = sqlComm.ExecuteScalar()
            End If

        End Sub
        Public Property Nombre() As String
            Get
                Return strNombre
            End Get

            Set(ByVal Value As String)

            End Set
        End Property
        Public Property NIF() As String
            Get
                Return strNIF
            End Get

            Set(ByVal Value As String)

            End Set
        End Property

        Public Property CP() As String
            Get
                Return strCP
            End Get

            Set(ByVal Value As String)

            End Set
        End Property
        Public Property Ciudad() As String
            Get
                Return strCiudad
            End Get

            Set(ByVal Value As String)

            End Set
        End Property
        Public Property Domicilio() As String
            Get
                Return strDomicilio
            End Get

            Set(ByVal Value As String)

            End Set
        End Property
        Public Property Provincia() As String
            Get
                Return strProvincia
            End Get

            Set(ByVal Value As String)

            End Set
        End Property

    End Class
End Class
''' <summary>
''' Holds one distributor toll invoice, loaded by customer and invoice number, with its consumption
''' per period and the aggregation code derived from tariff, voltage and power.
''' </summary>
Public Class FacturaDistribuidora

    Friend NumeroFactura As String
    Friend FechaFactura As Date
    Friend DesdeFecha As Date
    Friend HastaFecha As Date
    Friend TipoFactura As String
    Friend CodigoCliente As Integer
    Friend NombreCliente As String
    ''' <summary>
    ''' Set by the constructor; AgregacionREE holds the same kind of code, but only after
    ''' ReCalcularAgregacion runs.
    ''' </summary>
    Friend Agregacion As String
    Friend AgregacionREE As String
    Friend CodTarifa As Integer
    Friend NombreTarifa As String
    Friend DH As Integer
    Friend CodCalendario As Integer
    Friend NombreCalendario As String
    ''' <summary>
    ''' Active consumption per tariff period P1 to P6, taken from the TOTCONSUMO columns of the toll
    ''' invoice.
    ''' </summary>
    Friend ConsumoActivaP1 As Integer
    Friend ConsumoActivaP2 As Integer
    Friend ConsumoActivaP3 As Integer
    Friend ConsumoActivaP4 As Integer
    Friend ConsumoActivaP5 As Integer
    Friend ConsumoActivaP6 As Integer
    ''' <summary>
    ''' Reactive consumption is always set to zero by the constructor.
    ''' </summary>
    Friend ConsumoReactivaP1 As Integer
    Friend ConsumoReactivaP2 As Integer
    Friend ConsumoReactivaP3 As Integer
    Friend ConsumoReactivaP4 As Integer
    Friend ConsumoReactivaP5 As Integer
    Friend ConsumoReactivaP6 As Integer
    ''' <summary>
    ''' Filled from the invoice's distributor column; -1 marks a NULL value, which the aggregation
    ''' code turns into "0000".
    ''' </summary>
    Friend Comercializadora As Integer
    Friend Potencia As Double
    Friend NivelTension As Integer
    Friend CUPS As String

    Public Sub New(cliente As Integer, factura As String)
        Dim Sql As SqlClient.SqlCommand
        Dim sCad As String
        'Datos Generales
        sCad = "SELECT R.EMPRESA, R.CODABONADO,   R.NOMBREABONADO, R.IMPORTE, 	R.NumFactura, R.FechaLecturaAnt, R.FechaLectura, R.AñoLectura, R.BimLectura, R.Fecha, 	R.TipoPeriodo, R.Tarifa, R.NombreTarifa, R.TextoDisriminador as Periodos, 	F.TOTCONSUMOP1, F.TOTCONSUMOP2, F.TOTCONSUMOP3, F.TOTCONSUMOP4, F.TOTCONSUMOP5, F.TOTCONSUMOP6, 	C.DESCRIPCION AS NOMBRECALENDARIO, F.EMPCUALIFICADOPEAJE AS DISTRIBUIDORA, R.PCKW_AB as Potencia, A.CALENDARIO, R.CUPS  FROM RECIBOGRAFICO R 	INNER JOIN FACTURAPEAJE F 		ON R.EMPRESA=F.EMPRESA 		AND R.CODABONADO=F.CODABONADO 		AND R.AÑOLECTURA=F.AÑO 		AND R.BIMLECTURA=F.MES 		AND R.NUMFACTURA=F.NUMFACTURA  LEFT JOIN ABONADOS A 		ON R.EMPRESA=A.EMPRESA 		AND R.CODABONADO=a.CODABONADO  left join tipo_calendario c        on A.empresa=c.empresa and A.calendario=c.tipo_calendario  WHERE R.EMPRESA=@EMPRESA 	    AND R.NumFactura=@NUMFACTURA 	    AND R.CODABONADO=@CODABONADO  ORDER BY R.FECHA DESC"
        Sql = New SqlClient.SqlCommand(sCad, db)
        Sql.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        Sql.Parameters.Add("@numfactura", SqlDbType.Int).Value = factura
        Sql.Parameters.Add("@codabonado", SqlDbType.Int).Value = cliente
        Sql.CommandTimeout = 0
        Dim DA As New SqlClient.SqlDataAdapter(Sql)
        Dim dtFactura As New DataTable
        DA.Fill(dtFactura)
        ' When no row matches, every field keeps its type default and TipoFactura stays unset.
        If dtFactura.Rows.Count <> 0 Then
            NumeroFactura = dtFactura.Rows(0)("NumFactura").ToString
            DesdeFecha = Format(dtFactura.Rows(0)("FechaLEcturaAnt"), "dd/MM/yyyy")
            ' The period end is the reading date minus one day: a reading on 15/03/2024 gives
            ' HastaFecha 14/03/2024, so consecutive periods do not share a day.
            HastaFecha = Format(Date.Parse(dtFactura.Rows(0)("FechaLectura")).AddDays(-1), "dd/MM/yyyy")
            FechaFactura = Format(dtFactura.Rows(0)("Fecha"), "dd/MM/yyy")
            CodigoCliente = CInt(dtFactura.Rows(0)("CodAbonado").ToString)
            NombreCliente = dtFactura.Rows(0)("NombreAbonado").ToString
            CodTarifa = CInt(dtFactura.Rows(0)("Tarifa").ToString)
            NombreTarifa = dtFactura.Rows(0)("NombreTarifa").ToString

            ' A customer with no calendar falls back to calendar 1.
            If dtFactura.Rows(0)("Calendario") Is DBNull.Value Then
                CodCalendario = 1
            Else
                CodCalendario = CInt(dtFactura.Rows(0)("Calendario").ToString)
            End If
            NombreCalendario = dtFactura.Rows(0)("NombreCalendario").ToString
            If Not dtFactura.Rows(0)("Potencia") Is DBNull.Value Then
                Potencia = CDbl(dtFactura.Rows(0)("potencia").ToString)
            Else
                Potencia = 0
            End If
            If Not dtFactura.Rows(0)("Distribuidora") Is DBNull.Value Then
                Comercializadora = CInt(dtFactura.Rows(0)("Distribuidora"))
            Else
                Comercializadora = -1
            End If
            ' NivelTension is not assigned earlier in this constructor, so it is passed as 0,
            ' which ObtenerAgregacionREE maps to E0.
            Agregacion = ObtenerAgregacionREE(Comercializadora, NivelTension, NombreTarifa, Potencia)
            CUPS = dtFactura.Rows(0)("CUPS").ToString
            ConsumoActivaP1 = CInt(dtFactura.Rows(0)("TOTCONSUMOp1").ToString)
            ConsumoActivaP2 = CInt(dtFactura.Rows(0)("TOTCONSUMOp2").ToString)
            ConsumoActivaP3 = CInt(dtFactura.Rows(0)("TOTCONSUMOp3").ToString)
            ConsumoActivaP4 = CInt(dtFactura.Rows(0)("TOTCONSUMOp4").ToString)
            ConsumoActivaP5 = CInt(dtFactura.Rows(0)("TOTCONSUMOp5").ToString)
            ConsumoActivaP6 = CInt(dtFactura.Rows(0)("TOTCONSUMOp6").ToString)
            ConsumoReactivaP1 = 0
            ConsumoReactivaP2 = 0
            ConsumoReactivaP3 = 0
            ConsumoReactivaP4 = 0
            ConsumoReactivaP5 = 0
            ConsumoReactivaP6 = 0

            TipoFactura = "ML"
        End If
    End Sub
    ''' <summary>
    ''' Builds a 17-character code from seven parts: own distributor code (4), distributor (4),
    ''' incentive "0", voltage key (2), tariff key (2), discrimination key (2) and meter type (2).
    ''' With distributor row 12, distributor 345, voltage 0 and tariff "2.0 A" the result is
    ''' "0012"+"0345"+"0"+"E0"+"2A"+"E1"+"05" = "001203450E02AE105".
    ''' </summary>
    Private Function ObtenerAgregacionREE(EmpComercializadora As Integer, NivelTension As Integer, NombreTarifa As String, Potencia As Double) As String
        ' On any error the handler shows the message and resumes at the next statement, so the
        ' function can still return a code built from defaults.
        On Error GoTo fin
        ObtenerAgregacionREE = ""
        Dim sCad As String = ""
        Dim Comer As String
        Dim ClaveTipoContador As String
        Dim ClaveTarifa As String
        Dim ClaveNivelTension As String
        Dim ClaveDiscriminacion As String
        Dim ClaveIncentivo As String = "0"
        Dim Codigo As String
        Dim Tension As Integer
        Dim PotenciaFormateada As Double
        'AAAACCCCTTNTCTNPTNTNNNCI
        If EmpComercializadora < 0 Then Comer = "0000" Else Comer = Format(Integer.Parse(EmpComercializadora), "0000")

#Region "buscamos el codigo de la empresa "
        Dim cmd As New SqlClient.SqlCommand
        Dim DA As SqlClient.SqlDataAdapter
        Dim DT As New DataTable


        ' Takes the lowest CODIGO among the company's own distributors, or the one whose internal
        ' code equals the company code; with none, "0000".
        cmd = New SqlClient.SqlCommand("SELECT CODIGO FROM EMPRESASDISTRIBUIDORAS WHERE EMPRESA=@EMPRESA AND (PROPIA='S' or CODIGOINTERNO=@EMPRESA) ORDER BY CODIGO ASC", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        DA = New SqlClient.SqlDataAdapter(cmd)
        DA.Fill(DT)
        If DT.Rows.Count <> 0 Then
            Codigo = Format(DT.Rows(0)("CODIGO"), "0000")
        Else
            Codigo = "0000"
        End If
        DT = Nothing
        DA = Nothing
        cmd = Nothing
#End Region
#Region "Calculo de los datos necesari"
        Tension = 2
        'ClaveNivelTension
        ClaveNivelTension = "E0"
        Tension = NivelTension
        ' Values 1 to 7, 11 to 17 and anything unlisted give E0; 9 gives E1; 8 and 10 give E2.
        Select Case Tension
            Case 1 To 7
                ClaveNivelTension = "E0"
            Case 11 To 17
                ClaveNivelTension = "E0"
            Case 9
                ClaveNivelTension = "E1"
            Case 8, 10
                ClaveNivelTension = "E2"
            Case Else
                ClaveNivelTension = "E0"
        End Select
        'Clave tipo contador
        PotenciaFormateada = CDbl(Format(Potencia, "###,##0.000"))
        'ClaveTarifa
        ClaveTarifa = "2A"
        ClaveDiscriminacion = "E1"
        ClaveTipoContador = "05"


        ' The tariff name is normalised by removing dots, spaces and capital N, then uppercased,
        ' so "2.0 A" becomes "20A" and "3.0A ML" becomes "30AML".
        sCad = NombreTarifa
        sCad = Replace(sCad, ".", "")
        sCad = Replace(sCad, " ", "")
        sCad = Replace(sCad, "N", "")
        sCad = Trim(sCad)
        Select Case UCase(sCad)
            Case "20A", "20AML"
                ClaveTarifa = "2A"
                ClaveDiscriminacion = "E1"
                ClaveTipoContador = "05"
            Case "20DHA", "20ADH"
                ClaveTarifa = "2A"
                ClaveDiscriminacion = "E2"
                ClaveTipoContador = "05"
            Case "21A", "21AML"
                ClaveTarifa = "21"
                ClaveDiscriminacion = "E1"
                ClaveTipoContador = "05"
            Case "21DHA", "21ADH"
                ClaveTarifa = "21"
                ClaveDiscriminacion = "E2"
                ClaveTipoContador = "05"
            Case "20DHS", "20HDS"
                ClaveTarifa = "2A"
                ClaveDiscriminacion = "E3"
                ClaveTipoContador = "05"
            Case "21DHS", "21HDS"
                ClaveTarifa = "21"
                ClaveDiscriminacion = "E3"
                ClaveTipoContador = "05"
            Case "30A", "N30A", "30AML", "N30AML"
                ClaveTarifa = "30"
                ClaveDiscriminacion = "E3"
                ' For 3.0 and 3.1 tariffs, power above 50 gives meter type 03, otherwise 04.
                If PotenciaFormateada > 50 Then
                    ClaveTipoContador = "03"
                Else
                    ClaveTipoContador = "04"
                End If
            Case "31A", "31", "N31A", "31AML", "31ML", "N31AML"
                ClaveTarifa = "31"
                ClaveDiscriminacion = "E3"
                If PotenciaFormateada > 50 Then
                    ClaveTipoContador = "03"
                Else
                    ClaveTipoContador = "04"
                End If
            Case "61", "62", "63", "61A", "62A", "63A", "61ML", "62ML", "63ML", "61AML", "62AML", "63AML", "61B"
                ' The 6.x tariff key is the normalised name with A and ML stripped, so "61AML"
                ' gives "61"; "61B" keeps its B.
                ClaveTarifa = UCase(sCad).Replace("A", "").Replace(".", "").Replace(" ", "").Replace("ML", "")
                ClaveDiscriminacion = "G0"
                ' Power of 10000 or more gives meter type 01, otherwise 02.
                If PotenciaFormateada >= 10000 Then
                    ClaveTipoContador = "01"
                Else
                    ClaveTipoContador = "02"
                End If
        End Select

        Codigo = Codigo & Comer & ClaveIncentivo & ClaveNivelTension & ClaveTarifa & ClaveDiscriminacion & ClaveTipoContador
#End Region

        Dim cad2 As String
        cad2 = Codigo
        ObtenerAgregacionREE = cad2

        sCad = Codigo
        ' Exit Function keeps normal execution from falling into the error handler below.
        Exit Function
fin:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function

    ''' <summary>
    ''' Recomputes the code with the current field values, so any change to Comercializadora,
    ''' NivelTension, NombreTarifa or Potencia after construction is reflected. The result goes to
    ''' AgregacionREE, and Agregacion keeps the constructor's value.
    ''' </summary>
    Public Sub ReCalcularAgregacion()
        Try
            AgregacionREE = ObtenerAgregacionREE(Comercializadora, NivelTension, NombreTarifa, Potencia)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
