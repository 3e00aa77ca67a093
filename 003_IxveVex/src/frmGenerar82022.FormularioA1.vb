' Builds a semicolon-separated text file for the previous calendar year, with one line per supply
' point, where bills are grouped by the first 20 characters of the CUPS. FormularioA1 first adds
' up active and reactive energy per CUPS prefix. It then recreates a work table named by
' nombretabla1 and uses it only as the schema for an in-memory DataTable. For each prefix it runs
' a chain of lookups on the shared connection db (subscriber, transformer centre, latest bill,
' meter, readings, orders, self-consumption installation) and fills one row, dropping the prefix
' when key data is missing. Finally it writes every collected row under AppPath(True) and reports
' success or the exception in a message box.
Imports IxveVex.DLMS
Imports ClosedXML.Excel
Imports System.Data.OleDb
Imports APIVerifactu.VerifactuModule
Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every query filters on year = Now.Year - 1, so a run during year N reports year N-1. The
    ''' whole method runs inside one Try, so a failing query or conversion stops the run and shows
    ''' the exception message instead of the success message.
    ''' </summary>
    Private Sub FormularioA1()
        Try
            ' CEmpresa is used only to build the output file name.
            Dim CEmpresa As String = CodigoEmpR1(CodigoEmpresa)
            ' Returns one row per distinct 20-character CUPS prefix. max(r.cups) picks one full
            ' CUPS to represent the group, and the sums add periods 1 to 6 of active and reactive
            ' consumption over all of the year's bills that join to a FacturaPeaje row. A prefix
            ' whose bills have no matching FacturaPeaje row does not appear at all.
            Dim COMANDO1 As New SqlClient.SqlCommand("select max(r.cups) as cups,left(r.cups,20) , sum(totconsumop1+totconsumop2+totconsumop3+totconsumop4+totconsumop5+totconsumop6) as TotalActiva,  sum(totconsumoreacp1+totconsumoreacp2+totconsumoreacp3+totconsumoreacp4+totconsumoreacp5+totconsumoreacp6) as TotalReactiva  from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa  and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura  where f.empresa=@empresa  and year(fecha) = " & Now.Year - 1 & " group by left(r.cups,20) order by max(r.cups)", db)
            COMANDO1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            COMANDO1.CommandTimeout = 0
            Dim ADAPTADOR1 As New SqlClient.SqlDataAdapter(COMANDO1)
            Dim TABLASC1 As New DataTable
            ADAPTADOR1.Fill(TABLASC1)
            ' With no grouped rows there is nothing to report, so the method warns and returns
            ' before it touches the work table or the file.
            If TABLASC1.Rows.Count = 0 Then MsgBox("Formulario A 1 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation) : Exit Sub
            ' The drop sits in an empty Catch so that a table that does not exist yet does not
            ' stop the run; the CREATE below then always starts from an empty table.
            Dim COM8 As New SqlClient.SqlCommand() With {.CommandText = "Drop table " & nombretabla1 & "", .Connection = db}
            COM8.CommandTimeout = 0
            Try
                COM8.ExecuteNonQuery()
            Catch
            End Try
            ' These column names are the keys the loop writes through WTABLASC4 and the writer
            ' reads back. DataRow lookup by name falls back to a case-insensitive match, so
            ' spellings such as ENERGIA_EXCEDENTARIA or conexion_auto still reach these columns.
            COM8.CommandText = "CREATE TABLE " & nombretabla1 & " (nudo nvarchar(20),x float, y float,z float, cnae nvarchar(5), tarifa nvarchar(3), CUPS nvarchar(22), municipio nvarchar(5), provincia nvarchar(2), calidad nvarchar(2), conexion nvarchar(1), tension nvarchar(12), estado nvarchar(1), potcontratada float, potadscrita float, activa float, reactiva float,Autoconsumo int, equipo nvarchar(3),Fecha_instalacion nvarchar(10),Lecturas int,baja int,cambio int,FacturasEstimadas int,FacturasTotal int,cau nvarchar(50),cod_auto nvarchar(10),Generacion_Auto int,Conexion_Auto int,Energia_Autoconsumida float,Energia_Excedentaria float,cini nvarchar(50))"
            COM8.ExecuteNonQuery()
            Dim COMANDO4 As New SqlClient.SqlCommand("Select * from " & nombretabla1 & "", db)
            COMANDO4.CommandTimeout = 0
            Dim ADAPTADOR4 As New SqlClient.SqlDataAdapter(COMANDO4)
            Dim TABLA4 As New DataTable
            ' Filling from the table just created gives an empty DataTable with its columns and
            ' types, so NewRow yields rows of exactly that shape.
            ADAPTADOR4.Fill(TABLA4)
            Dim C4 As New SqlClient.SqlCommandBuilder(ADAPTADOR4)
            ' Each pass builds one output row. Any Continue For below drops the CUPS prefix
            ' without adding a row, so the file can have fewer lines than TABLASC1 has rows.
            For Each ROW1 As DataRow In TABLASC1.Rows
                Dim WTABLASC4 As DataRow = TABLA4.NewRow
                ' A sum over only NULLs comes back as DBNull, whose ToString is empty. The column
                ' is then set to DBNull rather than to an empty string that the float column could
                ' not hold.
                If ROW1("TotalActiva").ToString <> "" Then
                    WTABLASC4("activa") = ROW1("TotalActiva").ToString
                Else
                    WTABLASC4("activa") = DBNull.Value
                End If
                If ROW1("TotalReactiva").ToString <> "" Then
                    WTABLASC4("reactiva") = ROW1("TotalReactiva").ToString
                Else
                    WTABLASC4("reactiva") = DBNull.Value
                End If
                ' Reads subscriber-level data for the prefix: location, INE codes, voltage
                ' description and status, grouped per full CUPS and subscriber. fechaAlta is
                ' spliced in as a column expression, so it must be valid SQL in both the select
                ' list and the group by list. The self-consumption flag is turned into '' when
                ' NULL, so the "S" tests below never see DBNull; only Rows(0) is used afterwards.
                Dim SERIE1 As String = "SELECT  left(recibografico.CUPS,22) as CUPS,max(isnull(recibografico.autoconsumo,'')) as Autoconsumo,max(ReciboGrafico.TipoAutoconsumo) as TipoAutoconsumo,abonados.fechabaja, " & fechaAlta & ", abonados.potenciaadscrita,  Abonados.Longitud, Abonados.Latitud, Abonados.Altitud, recibografico.CodAbonado, Ciudades.CodigoINE as Municipio,  Tablaprovincias.CodigoINE AS Provincia, ten.DESCRIPCION as tension, Abonados.Condabo  FROM recibografico left join abonados on recibografico.empresa=abonados.empresa and recibografico.codabonado=abonados.codabonado  left JOIN  Ciudades ON abonados.Ciudad = Ciudades.codigo AND Abonados.empresa = Ciudades.empresa  left JOIN tablaprovincias ON Abonados.empresa=tablaprovincias.[prov-emp]  AND ciudades.provincia=tablaprovincias.[prov-cod]  left join TENSIONSUMINISTRO ten on  Abonados.empresa=ten.Empresa and  Abonados.tensión=ten.CODIGO   WHERE recibografico.Empresa=" & CodigoEmpresa & " and left(recibografico.cups,20) = @cups and year(recibografico.fecha)=" & Now.Year - 1 & " group by left(recibografico.CUPS,22) ,abonados.fechabaja, " & fechaAlta & ", abonados.potenciaadscrita,  Abonados.Longitud, Abonados.Latitud, Abonados.Altitud, recibografico.CodAbonado, Ciudades.CodigoINE ,  Tablaprovincias.CodigoINE , ten.DESCRIPCION , Abonados.Condabo order by cups"
                Dim COM4 As New SqlClient.SqlCommand(SERIE1, db)
                ' A CUPS shorter than 20 characters is kept whole.
                COM4.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                COM4.CommandTimeout = 0
                Dim ADP4 As New SqlClient.SqlDataAdapter(COM4)
                Dim TABLA4S1 As New DataTable
                ADP4.Fill(TABLA4S1)
                ' With no subscriber data for the prefix in that year, the supply point is left
                ' out of the file.
                If TABLA4S1.Rows.Count = 0 Then Continue For
                WTABLASC4("nudo") = ""
                ' Looks up the transformer centre of the subscribers on the prefix; only the first
                ' row in condabo order is used.
                Dim SERIE11 As String = "SELECT  Centros.CodCentro,Centros.Nudo  FROM abonados inner join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro   WHERE abonados.Empresa=" & CodigoEmpresa & "  and left(abonados.cups,20) = @cups  order by condabo"
                Dim COM44 As New SqlClient.SqlCommand(SERIE11, db)
                COM44.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                COM44.CommandTimeout = 0
                Dim ADP44 As New SqlClient.SqlDataAdapter(COM44)
                Dim TABLA4S11 As New DataTable
                ADP44.Fill(TABLA4S11)
                ' The node falls back in three steps: the centre's Nudo, else its CodCentro when
                ' Nudo is NULL, else the CUPS prefix itself when no centre is linked. For example,
                ' a centre with Nudo NULL and CodCentro 'CT12' gives 'CT12'.
                If TABLA4S11.Rows.Count > 0 Then
                    If TABLA4S11.Rows(0)("Nudo") Is DBNull.Value Then
                        WTABLASC4("nudo") = TABLA4S11.Rows(0)("CodCentro")
                    Else
                        WTABLASC4("nudo") = TABLA4S11.Rows(0)("Nudo")
                    End If
                Else
                    WTABLASC4("nudo") = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                End If
                ' Coordinates are copied as they are; the writer later rounds them to three
                ' decimals and writes 0 when they are absent.
                WTABLASC4("x") = TABLA4S1.Rows(0)("Longitud")
                WTABLASC4("y") = TABLA4S1.Rows(0)("Latitud")
                WTABLASC4("z") = TABLA4S1.Rows(0)("Altitud")
                ' Only an 'S' flag counts as self-consumption (1). Any other value, including the
                ' empty string produced for NULL, gives 0.
                If TABLA4S1.Rows(0)("Autoconsumo") <> "S" Then
                    WTABLASC4("Autoconsumo") = 0
                Else
                    WTABLASC4("Autoconsumo") = 1
                End If
                WTABLASC4("equipo") = Equipo(TABLA4S1.Rows(0)("CodAbonado"))
                WTABLASC4("calidad") = zonaCalidad
                ' Reads the latest bill of the year for this subscriber (bimlectura descending).
                ' It supplies the CNAE, the contracted power pckw_ab and the tariff code mapped
                ' through TarifasAccesoCNE; the left join leaves tarifa NULL when no mapping
                ' exists.
                Dim COM1 As New SqlClient.SqlCommand("select r.CUPS,r.cnae,abs(r.pckw_ab) as pckw_ab,abs(r.potenciafacturar) as potenciafacturar, t.CodigoCNE as tarifa from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa  And r.tarifa = t.Codigo where r.empresa=@empresa And CodAbonado=@abonado And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)
                COM1.Parameters.Add("@abonado", SqlDbType.Int).Value = TABLA4S1.Rows(0)("CodAbonado")
                COM1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                COM1.CommandTimeout = 0
                Dim ADP1 As New SqlClient.SqlDataAdapter(COM1)
                Dim TABLA4S As New DataTable
                ADP1.Fill(TABLA4S)
                ' If the subscriber has no bill of its own, the bills are looked up again by CUPS
                ' prefix, which also finds bills under another subscriber code. With neither, the
                ' prefix is skipped.
                If TABLA4S.Rows.Count = 0 Then
                    COM1 = New SqlClient.SqlCommand("select r.CUPS,r.cnae,abs(r.pckw_ab) as pckw_ab,abs(r.potenciafacturar) as potenciafacturar, t.CodigoCNE as tarifa from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa  And r.tarifa = t.Codigo where r.empresa=@empresa And left(CUPS,20)=@cups And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)
                    COM1.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                    COM1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    COM1.CommandTimeout = 0
                    Dim ADP5 As New SqlClient.SqlDataAdapter(COM1)
                    Dim TABLA5 As New DataTable
                    ADP5.Fill(TABLA5)
                    If TABLA5.Rows.Count = 0 Then
                        Continue For
                    End If
                    TABLA4S = TABLA5
                End If

                ' Adscribed power prefers the subscriber's potenciaadscrita and falls back to the
                ' latest bill's pckw_ab when that is empty or "0". For example, potenciaadscrita
                ' "0" and pckw_ab 5.75 give "5.75".
                Dim potads As String = IIf(TABLA4S1.Rows(0)("potenciaadscrita").ToString = "" Or TABLA4S1.Rows(0)("potenciaadscrita").ToString = "0", TABLA4S.Rows(0)("pckw_ab").ToString, TABLA4S1.Rows(0)("potenciaadscrita").ToString).ToString
                ' An empty result is stored as DBNull so the float column stays null; the writer
                ' then outputs 0.
                WTABLASC4("potadscrita") = IIf(potads <> "", potads, DBNull.Value)
                WTABLASC4("CUPS") = ROW1("CUPS")
                ' Gathers meter and tariff details for the CINI code. When a historical subscriber
                ' record with cambiotd=1 has a fechatraspaso after the bill date, its acfactura
                ' and tarifapeaje replace the current ones. abonados.empresa - abonados.empresa +
                ' 1 always evaluates to 1, so only meters with tipoaparato and claseaparato equal
                ' to 1 join. Cinstalacion comes back as '' when the meter's instal value is not a
                ' date.
                Dim SERIE2 As String = "SELECT distinct left(recibografico.CUPS,22) as CUPS,m.descripcion,con.telefono, abonados.codabonado,(case isnull([abonados historico].empresa,0) when 0 then Abonados.acfactura else [abonados historico].acfactura end) as Acfactura, AD, ten.Fases as fases, alq.PrecioActual as alquiler, Abonados.PCKW_AB as potencia, con.numeroserie, tar.Descripcion as tarifa, Abonados." & fechaAlta & " as Ainstalacion, (case isdate(con.instal) when 0 then '' else con.instal end) as Cinstalacion,isnull(con.situaciontg,0) as SituacionTG  FROM recibografico left join abonados on recibografico.empresa=abonados.empresa and recibografico.codabonado=abonados.codabonado left join [abonados historico] on recibografico.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and recibografico.codabonado=[abonados historico].codabonado and recibografico.fecha<[abonados historico].fechatraspaso  left join contadores con on Abonados.empresa = con.empresa and con.abonado = Abonados.CodAbonado  and abonados.empresa - abonados.empresa +1 = con.tipoaparato and abonados.empresa - abonados.empresa +1 = con.claseaparato  left join [TIPOS Alquiler] alq on Abonados.empresa = alq.Empresa and Abonados.TAlqReac = alq.CodAlquiler  left join EstructuraTarifasPeajes tar on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end) = tar.Empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end) = tar.Tarifa   left join TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa and ten.CODIGO = Abonados.tensión left join marcas m on con.marca = m.codigo  WHERE recibografico.Empresa= " & CodigoEmpresa & " and left(recibografico.cups,20) = @cups AND YEAR(recibografico.fecha) = " & Now.Year - 1 & " group by abonados.codabonado, (case isnull([abonados historico].empresa,0) when 0 then Abonados.acfactura else [abonados historico].acfactura end), AD, recibografico.cups,m.descripcion,con.telefono, ten.Fases, alq.PrecioActual, Abonados.PCKW_AB, con.numeroserie, tar.Descripcion, con.instal, abonados." & fechaAlta & ",isnull(con.situaciontg,0) "
                Dim COM As New SqlClient.SqlCommand(SERIE2, db)
                COM.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                Dim ADAPTADOR As New SqlClient.SqlDataAdapter(COM)
                Dim TABLASC As New DataTable
                ADAPTADOR.Fill(TABLASC)

                ' Only the first row is passed on. SituacionTG is 0 when the meter has none, so
                ' CInt always receives a number.
                WTABLASC4("CINI") = getCINI(TABLASC.Rows(0)("alquiler").ToString, TABLASC.Rows(0)("potencia").ToString, _
                                                    TABLASC.Rows(0)("tarifa").ToString, TABLASC.Rows(0)("numeroserie").ToString, _
                                                        TABLASC.Rows(0)("fases").ToString, TABLASC.Rows(0)("Acfactura").ToString, _
                                                            TABLASC.Rows(0)("AD").ToString, TABLASC.Rows(0)("descripcion").ToString, TABLASC.Rows(0)("Telefono").ToString, CInt(TABLASC.Rows(0)("SituacionTG").ToString))

                ' A valid meter date before 1 January of the current year is used as it is. A
                ' meter date on or after that day is replaced by the subscriber's alta date, as is
                ' a missing meter date. For example, a meter installed in March of the current
                ' year reports the alta date. Values that do not parse leave the field empty.
                Dim FECH2 As String = ""
                Dim result As DateTime
                If TABLASC.Rows(0)("Cinstalacion").ToString <> "" Then
                    If DateTime.TryParse(TABLASC.Rows(0)("Cinstalacion").ToString, result) Then
                        ' The literal "01/01/" has the same day and month, so the culture's
                        ' day/month order does not change the date CDate builds.
                        If DateTime.Compare(DateTime.Parse(TABLASC.Rows(0)("Cinstalacion")), CDate("01/01/" & Now.Year)) >= 0 Then
                            If DateTime.TryParse(TABLASC.Rows(0)("Ainstalacion").ToString, result) Then
                                FECH2 = result.ToString("dd/MM/yyyy")
                            End If
                        Else
                            If DateTime.TryParse(TABLASC.Rows(0)("Cinstalacion").ToString, result) Then
                                FECH2 = result.ToString("dd/MM/yyyy")
                            End If
                        End If
                    End If
                Else
                    If DateTime.TryParse(TABLASC.Rows(0)("Ainstalacion").ToString, result) Then
                        FECH2 = result.ToString("dd/MM/yyyy")
                    End If
                End If
                WTABLASC4("Fecha_instalacion") = FECH2
                ' count(*) without GROUP BY always returns one row, so lecturas gets a number, 0
                ' when there are no readings. It counts the readings of every subscriber on the
                ' prefix, not only those of the representative CUPS.
                Dim Com22 As New SqlClient.SqlCommand("SELECT count(*) as lecturas FROM lecturas inner join Abonados on lecturas.empresa=abonados.empresa and lecturas.codabonado=abonados.codabonado WHERE lecturas.EMPRESA = @empresa And lecturas.añolectura = " & Now.Year - 1 & " And  left(abonados.cups,20) = @cups ", db)
                Com22.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                Com22.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                Com22.CommandTimeout = 0
                Dim Adp22 As New SqlClient.SqlDataAdapter(Com22)
                Dim TABLASCCC As New DataTable
                Adp22.Fill(TABLASCCC)
                If TABLASCCC.Rows.Count <> 0 Then
                    WTABLASC4("lecturas") = TABLASCCC.Rows(0)("lecturas")
                Else
                    WTABLASC4("lecturas") = 0
                End If
                ' The excedente columns are negated before summing, which flips their sign, and
                ' ISNULL makes a missing period count as 0. This aggregate always returns one row,
                ' but with no matching bills both sums are DBNull, which the writer turns into 0.
                Dim COMs As New SqlClient.SqlCommand("select sum(isnull(-excedentep1,0)+isnull(-excedentep2,0)+isnull(-excedentep3,0)+isnull(-excedentep4,0)+isnull(-excedentep5,0)+isnull(-excedentep6,0)) as Excedente, sum(isnull(AutoconsumoP1,0)+isnull(AutoconsumoP2,0)+isnull(AutoconsumoP3,0)+isnull(AutoconsumoP4,0)+isnull(AutoconsumoP5,0)+isnull(AutoconsumoP6,0)) as Autoconsumo  from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa  and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura  WHERE r.Empresa=@empresa and left(r.cups,20) = @cups and year(r.fecha)=" & Now.Year - 1 & " ", db)
                COMs.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                COMs.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                COMs.CommandTimeout = 0
                Dim ADPs As New SqlClient.SqlDataAdapter(COMs)
                Dim TABLAs As New DataTable
                ADPs.Fill(TABLAs)
                If TABLAs.Rows.Count <> 0 Then
                    WTABLASC4("ENERGIA_EXCEDENTARIA") = TABLAs.Rows(0)("Excedente")
                    WTABLASC4("ENERGIA_Autoconsumida") = TABLAs.Rows(0)("Autoconsumo")
                Else
                    WTABLASC4("ENERGIA_EXCEDENTARIA") = 0
                    WTABLASC4("ENERGIA_Autoconsumida") = 0
                End If

                ' baja is "1" when at least one client order of tipo 10 for a subscriber on the
                ' prefix was closed during the reported year.
                Dim Com21 As New SqlClient.SqlCommand("Select ordenesclientes.* from OrdenesClientes left join abonados on ordenesclientes.empresa=abonados.empresa and ordenesclientes.abonado=abonados.codabonado where ordenesclientes.Empresa = " & CodigoEmpresa & " And ordenesclientes.tipo = 10 And year(ordenesclientes.FechaCierre) = " & Now.Year - 1 & " And  left(abonados.cups,20) = @cups", db)
                Com21.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                Dim Adp21 As New SqlClient.SqlDataAdapter(Com21)
                Dim TABLAS21 As New DataTable
                Adp21.Fill(TABLAS21)
                If TABLAS21.Rows.Count > 0 Then
                    WTABLASC4("baja") = "1"
                Else
                    WTABLASC4("baja") = "0"
                End If
                ' Unlike the other lookups, this one matches the full CUPS. More than one distinct
                ' holder name on the year's bills sets cambio to "1".
                Com21 = New SqlClient.SqlCommand("Select distinct NombreAbonado from ReciboGrafico where Empresa = " & CodigoEmpresa & " And year(fecha) = " & Now.Year - 1 & " And cups = @CUPS", db)
                Com21.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString
                Adp21 = New SqlClient.SqlDataAdapter(Com21)
                TABLAS21 = New DataTable
                Adp21.Fill(TABLAS21)
                If TABLAS21.Rows.Count > 1 Then
                    WTABLASC4("cambio") = "1"
                Else
                    WTABLASC4("cambio") = "0"
                End If
                ' getMunicipioINE always receives five characters. A six-character code is cut to
                ' its first five, and any other length leaves the column null.
                If TABLA4S1.Rows(0)("Municipio").ToString.Length = 5 Then
                    WTABLASC4("municipio") = getMunicipioINE(TABLA4S1.Rows(0)("Municipio").ToString)
                ElseIf TABLA4S1.Rows(0)("Municipio").ToString.Length = 6 Then
                    WTABLASC4("municipio") = getMunicipioINE(TABLA4S1.Rows(0)("Municipio").ToString.Substring(0, 5))
                End If

                ' Province is the first two characters of its INE code; shorter codes leave it
                ' null.
                If TABLA4S1.Rows(0)("Provincia").ToString.Length >= 2 Then
                    WTABLASC4("provincia") = TABLA4S1.Rows(0)("Provincia").ToString.Substring(0, 2)
                End If
                ' The connection field is the same fixed value "A" for every row.
                WTABLASC4("conexion") = "A"
                ' Voltage comes from the last three characters of the description and is expressed
                ' in kV with three decimals. "3X400" gives "400" and then 0.400, and "230" gives
                ' 0.230. A description of two characters or fewer is parsed whole, so "15" gives
                ' 0.015. If the characters are not numeric, the raw text is kept and the writer
                ' outputs 0.
                Dim TENSION2 As String = ""
                If TABLA4S1.Rows(0)("Tension").ToString <> "" Then
                    If TABLA4S1.Rows(0)("Tension").ToString.ToUpper.Contains("X") Then
                        Dim long0 As Integer = TABLA4S1.Rows(0)("Tension").ToString.Length
                        TENSION2 = TABLA4S1.Rows(0)("Tension").ToString.Substring(long0 - 3, 3)
                        Dim double1 As Double
                        If Double.TryParse(TENSION2, double1) Then
                            TENSION2 = FormatNumber(double1 / 1000, 3)
                        End If
                    Else
                        TENSION2 = TABLA4S1.Rows(0)("Tension")
                        If TENSION2.Length > 2 Then
                            Dim long0 As Integer = TABLA4S1.Rows(0)("Tension").ToString.Length
                            TENSION2 = TABLA4S1.Rows(0)("Tension").ToString.Substring(long0 - 3, 3)
                        End If
                        Dim double1 As Double
                        If Double.TryParse(TENSION2, double1) Then
                            TENSION2 = FormatNumber(double1 / 1000, 3)
                        End If
                    End If
                End If
                WTABLASC4("tension") = IIf(TENSION2 <> "", TENSION2, DBNull.Value)
                ' estado is "0" for any subscriber not in BAJA. For a BAJA subscriber it is "1"
                ' when fechabaja is on or before 31 December of the reported year, "0" when later,
                ' and empty when no fechabaja is recorded.
                Dim ESTADO1 As String = ""
                If TABLA4S1.Rows(0)("Condabo").ToString.ToUpper <> "BAJA" Then
                    ESTADO1 = "0"
                Else
                    If TABLA4S1.Rows(0)("fechabaja").ToString <> "" Then
                        If DateTime.Compare(DateTime.Parse(TABLA4S1.Rows(0)("fechabaja").ToString), CDate("31/12/" & Now.Year - 1)) <= 0 Then
                            ESTADO1 = "1"
                        Else
                            ESTADO1 = "0"
                        End If
                    End If
                End If
                WTABLASC4("estado") = ESTADO1
                ' A missing CNAE is written as "0000". Otherwise it is formatted with four digits,
                ' so a numeric code 111 becomes "0111".
                If IsDBNull(TABLA4S.Rows(0)("cnae")) OrElse TABLA4S.Rows(0)("cnae").ToString = String.Empty Then
                    WTABLASC4("cnae") = "0000"
                Else
                    WTABLASC4("cnae") = Format(TABLA4S.Rows(0)("cnae"), "0000")
                End If
                ' Contracted power comes from the latest bill's pckw_ab. When that is empty the
                ' column stays null and the writer outputs 0.
                If TABLA4S.Rows(0)("pckw_ab").ToString <> "" Then WTABLASC4("potcontratada") = TABLA4S.Rows(0)("pckw_ab").ToString


                ' Returns one row per bill of the year that joins to its toll invoice. The row
                ' count becomes FacturasTotal, and a prefix with no such bill is skipped.
                COMs = New SqlClient.SqlCommand("select abs(potfactp1) as potfactp1,abs(potfactp2) as potfactp2,abs(potfactp3) as potfactp3,abs(potfactp4) as potfactp4,abs(potfactp5) as potfactp5,abs(potfactp6) as potfactp6 from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa  and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura where f.empresa=@empresa and left(CUPS,20) = @cups and year(fecha) = " & Now.Year - 1 & " order by Mes desc", db)
                COMs.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                COMs.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                COMs.CommandTimeout = 0
                Dim ADPT As New SqlClient.SqlDataAdapter(COMs)
                Dim TABLACF As New DataTable
                ADPT.Fill(TABLACF)
                If TABLACF.Rows.Count = 0 Then
                    Continue For
                End If
                WTABLASC4("FacturasTotal") = TABLACF.Rows.Count
                ' Runs the same query limited to bills whose señal is 'ESTIMADA'. When there are
                ' none, the column is left null and the writer outputs 0.
                COMs = New SqlClient.SqlCommand("select abs(potfactp1) as potfactp1,abs(potfactp2) as potfactp2,abs(potfactp3) as potfactp3,abs(potfactp4) as potfactp4,abs(potfactp5) as potfactp5,abs(potfactp6) as potfactp6 from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa  and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura where f.empresa=@empresa and left(CUPS,20) = @cups and year(fecha) = " & Now.Year - 1 & " and r.señal='ESTIMADA' order by Mes desc", db)
                COMs.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ROW1("CUPS").ToString.Substring(0, Math.Min(20, ROW1("CUPS").ToString.Length))
                COMs.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                COMs.CommandTimeout = 0
                Dim adptestim As New SqlClient.SqlDataAdapter(COMs)
                Dim tablacfestim As New DataTable
                adptestim.Fill(tablacfestim)
                If tablacfestim.Rows.Count <> 0 Then
                    WTABLASC4("FacturasEstimadas") = tablacfestim.Rows.Count
                End If

                ' Self-consumption fields are filled only for flagged supply points, and only when
                ' an installation is linked through the subscriber's cau. Otherwise cau, cod_auto,
                ' Generacion_Auto and Conexion_Auto stay null and are written as empty fields.
                ' VersionV3 selects which query and which set of code mappings apply.
                If TABLA4S1.Rows(0)("Autoconsumo") = "S" Then
                    If Not VersionV3 Then
                        ' Without VersionV3, only cau and the installation's own Tecnologia are
                        ' read.
                        COMs = New SqlClient.SqlCommand("Select  isnull(InstalacionesFotovoltaicas.cau,'') as cau,InstalacionesFotovoltaicas.Tecnologia from abonados inner join instalacionesfotovoltaicas on abonados.empresa=instalacionesfotovoltaicas.empresa and abonados.cau=instalacionesfotovoltaicas.cau where abonados.empresa=" & CodigoEmpresa & " and abonados.codabonado=" & TABLA4S1.Rows(0)("CodAbonado") & " ", db)
                    Else
                        ' With VersionV3, the technology comes from ContadoresGeneracion.
                        ' Compensacion, Colectivo and TipoInstalacion come from the installation
                        ' and fall back to the subscriber's values when the installation's are
                        ' NULL or empty.
                        COMs = New SqlClient.SqlCommand("Select  isnull(InstalacionesFotovoltaicas.cau,'') as cau,contadoresgeneracion.Tecnologia,(case isnull(instalacionesfotovoltaicas.compensacion,'') when '' then Abonados.Compensacion else InstalacionesFotovoltaicas.Compensacion end) as compensacion,(case isnull(instalacionesfotovoltaicas.colectivo,'') when '' then Abonados.Colectivo else InstalacionesFotovoltaicas.Colectivo end) as colectivo,(case isnull(instalacionesfotovoltaicas.tipoinstalacion,'') when '' then Abonados.TipoInstalacion else instalacionesfotovoltaicas.tipoinstalacion end) as TipoInstalacion from abonados inner join instalacionesfotovoltaicas on abonados.empresa=instalacionesfotovoltaicas.empresa and abonados.cau=instalacionesfotovoltaicas.cau left join ContadoresGeneracion on instalacionesfotovoltaicas.empresa=contadoresgeneracion.empresa and instalacionesfotovoltaicas.cau=contadoresgeneracion.cau where abonados.empresa=" & CodigoEmpresa & " and abonados.codabonado=" & TABLA4S1.Rows(0)("CodAbonado") & " ", db)
                    End If
                    ADPT = New SqlClient.SqlDataAdapter(COMs)
                    Dim TABLACF22 As New DataTable
                    ADPT.Fill(TABLACF22)
                    If TABLACF22.Rows.Count <> 0 Then
                        WTABLASC4("cau") = TABLACF22.Rows(0)("cau").ToString
                        If Not VersionV3 Then
                            ' The listed TipoAutoconsumo codes blank the cau that was just set.
                            Select Case TABLA4S1.Rows(0)("TipoAutoconsumo").ToString
                                Case "32", "33", "42", "43", "52", "55", "56", "57", "58", "63", "64", "73", "74"
                                    WTABLASC4("cau") = ""
                            End Select

                            ' Unknown or missing technologies default to 5, the same value as FTV.
                            Select Case TABLACF22.Rows(0)("Tecnologia").ToString
                                Case "FTV"
                                    WTABLASC4("Generacion_Auto") = 5
                                Case "EOL"
                                    WTABLASC4("Generacion_Auto") = 7
                                Case "HID"
                                    WTABLASC4("Generacion_Auto") = 1
                                Case "COG"
                                    WTABLASC4("Generacion_Auto") = 2
                                Case Else
                                    WTABLASC4("Generacion_Auto") = 5
                            End Select

                            ' TipoAutoconsumo codes outside the listed ones leave Cod_auto null.
                            Select Case TABLA4S1.Rows(0)("TipoAutoconsumo").ToString
                                Case "31"
                                    WTABLASC4("Cod_auto") = "001"
                                Case "32"
                                    WTABLASC4("Cod_auto") = "002"
                                Case "33"
                                    WTABLASC4("Cod_auto") = "003"
                                Case "41"
                                    WTABLASC4("Cod_auto") = "004"
                                Case "42", "43"
                                    WTABLASC4("Cod_auto") = "005"
                                Case "51", "53", "54", "62", "63", "71", "72"
                                    WTABLASC4("Cod_auto") = "006"
                                Case "52", "55", "56", "57", "58", "64", "73", "74"
                                    WTABLASC4("Cod_auto") = "007"
                            End Select
                            ' Only codes in these three lists get a value; any other code leaves
                            ' conexion_auto null.
                            Select Case TABLA4S1.Rows(0)("TipoAutoconsumo").ToString
                                Case "53", "71", "32", "33", "42", "52", "55", "57"
                                    WTABLASC4("conexion_auto") = 0
                                Case "43", "58", "61", "63", "64", "73"
                                    WTABLASC4("conexion_auto") = 1
                                Case "31", "41", "51", "54", "62", "72", "56", "74"
                                    WTABLASC4("conexion_auto") = 0
                            End Select
                        Else
                            ' In this mode a collective installation ("S") blanks the cau.
                            Select Case TABLACF22.Rows(0)("Colectivo").ToString
                                Case "S"
                                    WTABLASC4("cau") = ""
                            End Select
                            ' Technology codes must match exactly as written; anything not listed
                            ' defaults to 5.
                            Select Case TABLACF22.Rows(0)("Tecnologia").ToString
                                Case "b41", "b42", "b51", "b52"
                                    WTABLASC4("Generacion_Auto") = 1
                                Case "a11", "a12", "a13", "b60", "b72", "b80"
                                    WTABLASC4("Generacion_Auto") = 2
                                Case "a20", "c10", "c20", "c30"
                                    WTABLASC4("Generacion_Auto") = 4
                                Case "b11", "b12"
                                    WTABLASC4("Generacion_Auto") = 5
                                Case "b21"
                                    WTABLASC4("Generacion_Auto") = 7
                                Case "B3", "b30"
                                    WTABLASC4("Generacion_Auto") = 8
                                Case Else
                                    WTABLASC4("Generacion_Auto") = 5
                            End Select

                            ' Codes 31 to 74 use the same table as the branch above, while 11 and
                            ' 12 are resolved from the Colectivo and Compensacion flags. For
                            ' example, "12" with Colectivo "N" and Compensacion "S" gives "004",
                            ' and with both "N" it gives "006".
                            Select Case TABLA4S1.Rows(0)("TipoAutoconsumo").ToString
                                Case "31"
                                    WTABLASC4("Cod_auto") = "001"
                                Case "32"
                                    WTABLASC4("Cod_auto") = "002"
                                Case "33"
                                    WTABLASC4("Cod_auto") = "003"
                                Case "41"
                                    WTABLASC4("Cod_auto") = "004"
                                Case "42", "43"
                                    WTABLASC4("Cod_auto") = "005"
                                Case "51", "53", "54", "62", "63", "71", "72"
                                    WTABLASC4("Cod_auto") = "006"
                                Case "52", "55", "56", "57", "58", "64", "73", "74"
                                    WTABLASC4("Cod_auto") = "007"
                                Case "11"
                                    If TABLACF22.Rows(0)("Colectivo").ToString = "S" And TABLACF22.Rows(0)("Compensacion") = "S" Then
                                        WTABLASC4("Cod_auto") = "003"
                                    ElseIf TABLACF22.Rows(0)("Colectivo").ToString = "S" Then
                                        WTABLASC4("Cod_auto") = "002"
                                    Else
                                        WTABLASC4("Cod_auto") = "001"
                                    End If
                                Case "12"
                                    If TABLACF22.Rows(0)("Colectivo").ToString = "S" And TABLACF22.Rows(0)("Compensacion") = "S" Then
                                        WTABLASC4("Cod_auto") = "005"
                                    ElseIf TABLACF22.Rows(0)("Compensacion") = "S" Then
                                        WTABLASC4("Cod_auto") = "004"
                                    ElseIf TABLACF22.Rows(0)("Colectivo").ToString = "S" And TABLACF22.Rows(0)("Compensacion") <> "S" Then
                                        WTABLASC4("Cod_auto") = "007"
                                    ElseIf TABLACF22.Rows(0)("Colectivo").ToString <> "S" And TABLACF22.Rows(0)("Compensacion") <> "S" Then
                                        WTABLASC4("Cod_auto") = "006"
                                    End If
                            End Select

                            ' TipoInstalacion "03" maps to 1, "04" and "05" map to 2, and
                            ' everything else, including NULL, maps to 0.
                            If Not IsDBNull(TABLACF22.Rows(0)("TipoInstalacion")) Then
                                Select Case TABLACF22.Rows(0)("TipoInstalacion").ToString
                                    Case "01", "02"
                                        WTABLASC4("conexion_auto") = 0
                                    Case "03"
                                        WTABLASC4("conexion_auto") = 1
                                    Case "04", "05"
                                        WTABLASC4("conexion_auto") = 2
                                    Case Else
                                        WTABLASC4("conexion_auto") = 0
                                End Select
                            Else
                                WTABLASC4("conexion_auto") = 0
                            End If
                        End If
                    End If
                End If
                Dim Excedente1 As Double = 0
                For i = 0 To 5
                    If TABLACF.Rows(0)(i).ToString <> "" Then
                        If TABLACF.Rows(0)(i) > Excedente1 Then
                            Excedente1 = TABLACF.Rows(0)(i)
                        End If
                    End If
                Next
                ' The tariff is the mapped code of the latest bill used above, or empty when that
                ' bill has no mapping.
                Dim TP1 As String = ""
                If TABLA4S.Rows(0)("tarifa").ToString <> "" Then
                    TP1 = TABLA4S.Rows(0)("tarifa").ToString
                Else
                    TP1 = ""
                End If
                WTABLASC4("tarifa") = TP1

                ' The row is added only after all lookups succeed; every earlier Continue For
                ' discards it.
                TABLA4.Rows.Add(WTABLASC4)
            Next
            ' The file goes into the folder given by AppPath(True), is named with CEmpresa and the
            ' reported year, and is overwritten on each run because append is False.
            Dim E4 As New IO.StreamWriter(AppPath(True) & "\CIR8_2021_A1_" & CEmpresa & "_" & Now.Year - 1 & ".txt", False)
            ' Fields are written in a fixed order separated by ";", and the last one is followed
            ' by a newline instead. This order, not the table's column order, defines the file
            ' layout.
            For Each ROW As DataRow In TABLA4.Rows
                E4.Write(IIf(ROW("nudo").ToString <> "", ROW("nudo").ToString, "") & ";")
                ' Coordinates are rounded to three decimals through RoundSys and written with a
                ' 0.000 pattern; a null coordinate is written as 0.
                If ROW("x").ToString <> "" Then
                    E4.Write(IIf(ROW("x").ToString <> "" Or ROW("x") = 0, Format(RoundSys(ROW("x"), 3), "0.000"), "0") & ";")
                Else
                    E4.Write("0" & ";")
                End If
                If ROW("y").ToString <> "" Then
                    E4.Write(IIf(ROW("y").ToString <> "" Or ROW("y") = 0, Format(RoundSys(ROW("y"), 3), "0.000"), "0") & ";")
                Else
                    E4.Write("0" & ";")
                End If
                If ROW("z").ToString <> "" Then
                    E4.Write(IIf(ROW("z").ToString <> "" Or ROW("z") = 0, Format(RoundSys(ROW("z"), 3), "0.000"), "0") & ";")
                Else
                    E4.Write("0" & ";")
                End If
                E4.Write(IIf(ROW("cnae").ToString <> "", ROW("cnae").ToString, "") & ";")
                E4.Write(IIf(ROW("tarifa").ToString <> "", ROW("tarifa").ToString, "") & ";")
                E4.Write(IIf(ROW("CUPS").ToString <> "", ROW("CUPS").ToString, "") & ";")
                E4.Write(IIf(ROW("municipio").ToString <> "", ROW("municipio").ToString, "") & ";")
                E4.Write(IIf(ROW("provincia").ToString <> "", ROW("provincia").ToString, "") & ";")
                E4.Write(IIf(ROW("calidad").ToString <> "", ROW("calidad").ToString, "") & ";")
                E4.Write(IIf(ROW("conexion").ToString <> "", ROW("conexion").ToString, "") & ";")
                ' Voltage stored as text is parsed again and rewritten with three decimals;
                ' anything not numeric becomes 0.
                If ROW("tension").ToString <> "" Then
                    Dim double3 As Double
                    If Double.TryParse(ROW("tension").ToString, double3) Then
                        E4.Write(IIf(ROW("tension").ToString <> "", Format(Double.Parse(ROW("tension")), "0.000"), "0") & ";")
                    Else
                        E4.Write("0" & ";")
                    End If
                Else
                    E4.Write("0" & ";")
                End If
                E4.Write(IIf(ROW("estado").ToString <> "", ROW("estado").ToString, "") & ";")
                ' Powers follow the same scheme as the energies below: three decimals when
                ' present, 0 when null.
                If ROW("potcontratada").ToString <> "" Then E4.Write(IIf(ROW("potcontratada").ToString <> "", Format(Double.Parse(ROW("potcontratada")), "0.000"), "0") & ";") Else E4.Write("0" & ";")
                If ROW("potadscrita").ToString <> "" Then E4.Write(IIf(ROW("potadscrita").ToString <> "", Format(Double.Parse(ROW("potadscrita")), "0.000"), IIf(ROW("potcontratada").ToString <> "", Format(Double.Parse(ROW("potcontratada")), "0.000"), "0")) & ";") Else E4.Write("0" & ";")
                If ROW("activa").ToString <> "" Then E4.Write(IIf(ROW("activa").ToString <> "", Format(Double.Parse(ROW("activa")), "0.000"), "0") & ";") Else E4.Write("0" & ";")
                If ROW("reactiva").ToString <> "" Then E4.Write(IIf(ROW("reactiva").ToString <> "", Format(Double.Parse(ROW("reactiva")), "0.000"), "0") & ";") Else E4.Write("0" & ";")
                ' Text and integer fields are written as stored, and a null value gives an empty
                ' field.
                E4.Write(IIf(ROW("autoconsumo").ToString <> "", ROW("autoconsumo").ToString, "") & ";")
                E4.Write(IIf(ROW("cini").ToString <> "", ROW("cini").ToString, "") & ";")
                E4.Write(IIf(ROW("fecha_instalacion").ToString <> "", ROW("fecha_instalacion").ToString, "") & ";")
                E4.Write(IIf(ROW("lecturas").ToString <> "", ROW("lecturas").ToString, "") & ";")
                E4.Write(IIf(ROW("baja").ToString <> "", ROW("baja").ToString, "") & ";")
                E4.Write(IIf(ROW("cambio").ToString <> "", ROW("cambio").ToString, "") & ";")
                ' Invoice counts are whole numbers, so Double.Parse gives values that print
                ' without decimals; for example, 12 stays "12".
                If ROW("facturasestimadas").ToString <> "" Then
                    E4.Write(IIf(ROW("facturasestimadas").ToString <> "", Double.Parse(ROW("facturasestimadas")), "0") & ";")
                Else
                    E4.Write("0" & ";")
                End If
                If ROW("facturastotal").ToString <> "" Then E4.Write(IIf(ROW("facturastotal").ToString <> "", Double.Parse(ROW("facturastotal")), "0") & ";") Else E4.Write("0" & ";")
                ' These self-consumption fields are empty for supply points without
                ' self-consumption or without a linked installation.
                E4.Write(IIf(ROW("cau").ToString <> "", ROW("cau").ToString, "") & ";")
                E4.Write(IIf(ROW("cod_auto").ToString <> "", ROW("cod_auto").ToString, "") & ";")
                E4.Write(IIf(ROW("generacion_auto").ToString <> "", ROW("generacion_auto").ToString, "") & ";")
                E4.Write(IIf(ROW("conexion_auto").ToString <> "", ROW("conexion_auto").ToString, "") & ";")
                ' Energy totals are sums over the year's bills, and a null sum is written as 0.
                If ROW("energia_autoconsumida").ToString <> "" Then
                    E4.Write(IIf(ROW("energia_autoconsumida").ToString <> "", Format(Double.Parse(ROW("energia_autoconsumida")), "0.##0"), "0") & ";")
                Else
                    E4.Write("0" & ";")
                End If
                If ROW("energia_excedentaria").ToString <> "" Then
                    ' The last field ends the line with vbNewLine rather than a separator.
                    E4.Write(IIf(ROW("energia_excedentaria").ToString <> "", Format(Double.Parse(ROW("energia_excedentaria")), "0.##0"), "0") & vbNewLine)
                Else
                    E4.Write("0" & vbNewLine)
                End If
            Next
            ' Closing flushes the StreamWriter, so the success message appears only after the
            ' whole file has been written.
            E4.Close()


            MessageBox.Show("Formulario A1 - Fichero creado correctamente", "Welnerio", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Any exception from a query, a conversion or the file write ends the run here and
            ' shows its message.
            MessageBox.Show(ex.Message, "Welnerio", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub


End Class
