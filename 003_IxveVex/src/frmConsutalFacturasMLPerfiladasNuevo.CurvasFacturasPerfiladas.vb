Imports System.Data.SqlClient

Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For the month in cmbMes and year in txtAño, adds each qualifying hourly reading into one
    ''' PerfiladoFacturasDistribuidora row per company, aggregation, day and customer. The row is
    ''' created on the first reading and summed into after that. Pass 1 reads the month's own
    ''' readings and pass 2 reads the 00:00 reading of the following month's first day.
    ''' </summary>
    Private Sub AgregarCurvasFacturasPerfiladas()
        ' Any error shows a message and resumes at the next statement, so one bad row does not
        ' stop the run but can leave that row half-processed.
        On Error GoTo Error1
        'Bajado el consumo en el CCH sin perfilar
        Dim Fecha_Inicio As Date
        Dim Fecha_Final As Date
        Dim Fecha_Siguiente As Date
        Dim Agregacion As String
        Dim dbSelect As SqlClient.SqlCommand
        Dim adpSelect As SqlClient.SqlDataAdapter
        Dim consumoclientesree As DataTable
        Dim Dia As Integer
        Dim Hora As String
        Dim Tabla As DataTable
        Dim consulta As String

        'Nos creamos un bucle for para separar el calculo, en importaciones (TCURVAS) y repositorio(CCH_Fact), para cada uno de ellos
        'establecemos una fecha de inicio y final, de un dia antes. Estas fechas son diferentes, para el caso de Importaciones
        'la fecha final es el primer dia del mes, por ejemplo 1 de enero de 2019, en el caso de repositorio la fecha final es
        'el primer dia del mes siguiente , es decir 1 de febrero, y la inicio es 00.00 porque la fecha y hora de la lectura sera
        'la que cumple que se mayor que la fecha inicio pero menor o igual que la fecha final, siendo en el primer caso una
        'fecha y en el segundo el siguiente mes.
        For i As Integer = 1 To 2
            If i = 1 Then 'IMPORTACIONES
                ' These strings become Dates through the current culture, so it must read day
                ' first. Example for 01/2019: Fecha_Inicio 01/01/2019, Fecha_Final 02/01/2019,
                ' Fecha_Siguiente 31/01/2019.
                Fecha_Inicio = ("01/" & cmbMes.Text & "/" & txtAño.Text)
                Fecha_Final = ("02/" & cmbMes.Text & "/" & txtAño.Text)
                Fecha_Siguiente = Fecha_Inicio.AddMonths(1).AddDays(-1)
                ' Takes readings dated from the 2nd to the last day, plus those on the 1st except
                ' 00:00. Style 103 keeps only dd/mm/yyyy, and style 108 cut to 5 characters gives
                ' hh:mi. The date literals are compared under the session's date format.
                consulta = "SELECT 1 as Tipo,TCURVAS.empresa,TCURVAS.Fecha,TCURVAS.cliente,TCURVAS.numserie,TCURVAS.periodomedida," &
                "TCURVAS.fechamed,TCURVAS.activaeinc,TCURVAS.activasinc,TCURVAS.reactiva1inc," &
                "TCURVAS.reactiva2inc,TCURVAS.reactiva3inc,TCURVAS.reactiva4inc," &
                "TCURVAS.flags,isnull(TCURVAS.telemedida,'') as Telemedida,TCURVAS.epoca " &
                "From TCURVAS WHERE Empresa=@Empresa" &
                " and isnull(Telemedida,'')<>'TG' and ( (CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))>='" & Format(Fecha_Final, "dd/MM/yyyy") & "' AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))<='" & Format(Fecha_Siguiente, "dd/MM/yyyy") & "')  OR " &
                "(CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))='" & Format(Fecha_Inicio, "dd/MM/yyyy") &
                "' AND CONVERT(NVARCHAR(5),FECHAMED,108)<>'00:00')) union " &
                "SELECT 2 as Tipo,CCH_FACT.empresa,CCH_FACT.Fecha,CCH_FACT.cliente,CCH_FACT.numserie,CCH_FACT.periodomedida," &
                "CCH_FACT.fechamed,isnull(CCH_FACT.activaeinc,0)/1000 as activaeinc,isnull(CCH_FACT.activasinc,0)/1000 as activasinc,isnull(CCH_FACT.reactiva1inc,0)/1000 as reactiva1inc," &
                "isnull(CCH_FACT.reactiva2inc,0)/1000 as reactiva2inc,isnull(CCH_FACT.reactiva3inc,0)/1000 as reactiva3inc,isnull(CCH_FACT.reactiva4inc,0)/1000 as reactiva4inc," &
                "CCH_FACT.flags,isnull(CCH_FACT.telemedida,'') as Telemedida,CCH_FACT.epoca " &
                "From CCH_FACT WHERE Empresa=@Empresa" &
                " and isnull(Telemedida,'')='TG' and ((CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))>='" & Format(Fecha_Final, "dd/MM/yyyy") & "' AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))<='" & Format(Fecha_Siguiente, "dd/MM/yyyy") & "')  OR " &
                "(CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))='" & Format(Fecha_Inicio, "dd/MM/yyyy") &
                "' AND CONVERT(NVARCHAR(5),FECHAMED,108)<>'00:00')) "

            Else
                Dim AñoSiguiente As Integer
                Dim MesSiguiente As Integer
                Dim Dia_Siguiente As Integer
                AñoSiguiente = CInt(txtAño.Text)
                ' String plus number is added numerically. A December run rolls over, for example
                ' 12/2019 gives 1/1/2020.
                MesSiguiente = cmbMes.Text + 1
                If MesSiguiente > 12 Then
                    AñoSiguiente = AñoSiguiente + 1
                    MesSiguiente = 1
                End If
                Dia_Siguiente = 1
                Fecha_Inicio = (Dia_Siguiente & "/" & MesSiguiente & "/" & AñoSiguiente) 'el primer dia del mes siguiente
                'vamos a buscar la primera fecha de medida 00.00 del mes siguiente
                consulta = "SELECT 1 as Tipo,TCURVAS.empresa,TCURVAS.Fecha,TCURVAS.cliente,TCURVAS.numserie,TCURVAS.periodomedida," &
                "TCURVAS.fechamed,TCURVAS.activaeinc,TCURVAS.activasinc,TCURVAS.reactiva1inc," &
                "TCURVAS.reactiva2inc,TCURVAS.reactiva3inc,TCURVAS.reactiva4inc," &
                "TCURVAS.flags,isnull(TCURVAS.telemedida,'') as Telemedida,TCURVAS.epoca " &
                "from TCurvas where Empresa=@Empresa" &
                " and isnull(Telemedida,'')<>'TG' and fechaMed='" & Format(Fecha_Inicio, "dd/MM/yyyy") &
                "' AND CONVERT(NVARCHAR(5),FECHAMED,108)='00:00' " &
                "union " &
                "SELECT 2 as Tipo,CCH_FACT.empresa,CCH_FACT.Fecha,CCH_FACT.cliente,CCH_FACT.numserie,CCH_FACT.periodomedida," &
                "CCH_FACT.fechamed,isnull(CCH_FACT.activaeinc,0)/1000 as activaeinc,isnull(CCH_FACT.activasinc,0)/1000 as activasinc,isnull(CCH_FACT.reactiva1inc,0)/1000 as reactiva1inc," &
                "isnull(CCH_FACT.reactiva2inc,0)/1000 as reactiva2inc,isnull(CCH_FACT.reactiva3inc,0)/1000 as reactiva3inc,isnull(CCH_FACT.reactiva4inc,0)/1000 as reactiva4inc," &
                "CCH_FACT.flags,isnull(CCH_FACT.telemedida,'') as Telemedida,CCH_FACT.epoca " &
                "From CCH_FACT where Empresa=@Empresa" &
                " and isnull(Telemedida,'')='TG' and fechaMed='" & Format(Fecha_Inicio, "dd/MM/yyyy") &
                "' AND CONVERT(NVARCHAR(5),FECHAMED,108)='00:00' "
            End If

            'Abrimos una primera consulta que nos obtenga de la tabla TCURVAS o de la tabla CCH_FACT los datos de aquellas filas
            'que correspondan a la fecha final, para el numero inicial de fecha y hora, el periodo 1 por ejemplo , es decir
            'las lecturas, la cual nos servira para comparar la fecha de medida de las lecturas de la tabla consumos
            'cliente REE que veremos a continuacion, , cuyo resultado metemos en la dbselect y adpselect
            dbSelect = New SqlClient.SqlCommand(consulta, dbTM)
            ' Curves are read through dbTM, while customer data and totals go through db.
            dbSelect.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            adpSelect = New SqlClient.SqlDataAdapter(dbSelect)

            'Nos metemos en la tabla que nos contiene los resultados establecidos en la adpselect y lo pasamos a la tabla tabla
            Tabla = New DataTable
            adpSelect.Fill(Tabla)

            'La nueva barra de progreso deja de ser invisible :)
            Barra.Visible = True
            ' Maximum is set only when rows exist, and it equals the count, so the last
            ' Barra.Value equals Maximum.
            If Tabla.Rows.Count <> 0 Then Barra.Maximum = Tabla.Rows.Count
            Barra.Minimum = 0

            'Comenzamos a recorrer la tabla de nuestra consulta iniciada en la dbSelect
            Dim Rec_Total As Long = 0
            If Tabla.Rows.Count <> 0 Then
                For Recorrer_Tabla = 0 To Tabla.Rows.Count - 1
                    'validamos que el cliente no venga vacio
                    If Tabla.Rows(Recorrer_Tabla)("Cliente") <> "" And IsNumeric(Tabla.Rows(Recorrer_Tabla)("Cliente")) Then
                        consumoclientesree = New DataTable
                        Dim consultaREE As SqlCommand = Nothing
                        ' The Provincia column exists only in the second query, so this flag must
                        ' give the same answer here and at the check on Provincia below.
                        If DistintasProvinciasREE() = 0 Then
                            consultaREE = New SqlCommand("select Potencia as Pckw_Ab, NivelTension as Nivel, NombreTarifa, Comercializadora as EmpCualificadoPeaje, CurvaCargaTM,isnull(Telegestion,'') as Telegestion from consumosclientesREE where empresa=@Empresa and Cliente=@Cliente and año=@Anio and Mes=@Mes and Potencia>=0 order by fechalectura", db)
                        Else
                            consultaREE = New SqlCommand("select Potencia as Pckw_Ab, NivelTension as Nivel, NombreTarifa, Comercializadora as EmpCualificadoPeaje, CurvaCargaTM,isnull(Telegestion,'') as Telegestion,right(agregacion,2) as Provincia from consumosclientesREE where empresa=@Empresa and Cliente=@Cliente and año=@Anio and Mes=@Mes and Potencia>=0 order by fechalectura", db)
                        End If
                        consultaREE.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                        consultaREE.Parameters.AddWithValue("@Cliente", CDec(Tabla.Rows(Recorrer_Tabla)("Cliente")))
                        consultaREE.Parameters.AddWithValue("@Anio", CInt(txtAño.Text))
                        consultaREE.Parameters.AddWithValue("@Mes", CInt(cmbMes.Text))

                        Dim adpREE As New SqlDataAdapter(consultaREE)
                        adpREE.Fill(consumoclientesree)
                        If consumoclientesree.Rows.Count <> 0 Then
                            'Nos traemos la potencia tfv y la comparamos con la de las perfiladas nuevas para diferenciarlas
                            If consumoclientesree.Rows(0)("pckw_ab") <= 450 And ((Tabla.Rows(Recorrer_Tabla)("Tipo") = 1 And consumoclientesree.Rows(0)("CurvaCargaTM") = "HO" And consumoclientesree.Rows(0)("Telegestion") <> "1") Or (Tabla.Rows(Recorrer_Tabla)("Tipo") = 2 And consumoclientesree.Rows(0)("Telegestion") = "1")) Then
                                Agregacion = ObtenerAgregacionREE(consumoclientesree, True, CodigoDistribuidoraREE)
                                If DistintasProvinciasREE() = 1 Then
                                    If Not IsDBNull(consumoclientesree.Rows(0)("Provincia")) Then
                                        Agregacion = Agregacion & "_" & consumoclientesree.Rows(0)("provincia")
                                    Else
                                        ' A null province still adds a 3-character suffix, so
                                        ' aggregation keys keep the same length.
                                        Agregacion = Agregacion & "_  "
                                    End If
                                End If

                                'Buscamos si para el dia de medida obtenido llamado fecha                            
                                If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("Fechamed")) Then
                                    'Dia de la fecha de medida
                                    Dia = Date.Parse(Tabla.Rows(Recorrer_Tabla)("FechaMed")).Day
                                    'formateamos la hora para diferenciar entre 1 y 01
                                    Hora = CStr(Hour(Tabla.Rows(Recorrer_Tabla)("FechaMed")))
                                    'Ya podemos sumar
                                    Hora = Format(CDbl(Hora) + 1, "00")

                                    Dim select5 As New SqlCommand("select * from PerfiladoFacturasDistribuidora where empresa=@Empresa and Agregacion=@Agregacion and año=@Anio and mes=@Mes and Dia =@Dia and cliente=@Cliente ", db)
                                    select5.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                                    select5.Parameters.AddWithValue("@Agregacion", Agregacion)
                                    select5.Parameters.AddWithValue("@Anio", CInt(txtAño.Text))
                                    select5.Parameters.AddWithValue("@Mes", CInt(cmbMes.Text))
                                    select5.Parameters.AddWithValue("@Dia", Dia)
                                    select5.Parameters.AddWithValue("@Cliente", CDec(Tabla.Rows(Recorrer_Tabla)("Cliente")))
                                    Dim adp5 As New SqlDataAdapter(select5)
                                    ' Generates the INSERT and UPDATE used by adp5.Update from the
                                    ' select *. Updating an existing row needs a primary key or
                                    ' unique column in that result.
                                    Dim builder5 As New SqlCommandBuilder(adp5)
                                    Dim Tabla5 As New DataTable
                                    adp5.Fill(Tabla5)
                                    'Si hay resultados
                                    If Tabla5.Rows.Count <> 0 Then
                                        'A la Tabla5 en el dia le hacemos las modificaciones si son nulos.
                                        If IsDBNull(Tabla5.Rows(0)("CC_Activa" & Hora & "")) Then Tabla5.Rows(0)("CC_Activa" & Hora & "") = 0
                                        If IsDBNull(Tabla5.Rows(0)("CC_Reactiva" & Hora & "")) Then Tabla5.Rows(0)("CC_Reactiva" & Hora & "") = 0
                                        If IsDBNull(Tabla5.Rows(0)("CC_ActivaTeleg" & Hora & "")) Then Tabla5.Rows(0)("CC_ActivaTeleg" & Hora & "") = 0
                                        If IsDBNull(Tabla5.Rows(0)("CC_ReactivaTeleg" & Hora & "")) Then Tabla5.Rows(0)("CC_ReactivaTeleg" & Hora & "") = 0

                                        'Sumamos la energia que nos va dando del CCH sin perfilar y lo metemos en la Tabla5
                                        If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("activaeinc")) Then Tabla5.Rows(0)("CC_Activa" & Hora & "") = Tabla5.Rows(0)("CC_Activa" & Hora & "") + Tabla.Rows(Recorrer_Tabla)("activaeinc")
                                        If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")) Then Tabla5.Rows(0)("CC_Reactiva" & Hora & "") = Tabla5.Rows(0)("CC_Reactiva" & Hora & "") + Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")

                                        'Filtro que solo sucede en los casos cuando estamos dentro del select "consumo con telegestion", esto sucede en el caso del repositorio
                                        If Tabla.Rows(Recorrer_Tabla)("Telemedida") = "TG" Then
                                            If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("activaeinc")) Then Tabla5.Rows(0)("CC_ActivaTeleg" & Hora & "") = Tabla5.Rows(0)("CC_ActivaTeleg" & Hora & "") + Tabla.Rows(Recorrer_Tabla)("activaeinc")
                                            If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")) Then Tabla5.Rows(0)("CC_ReactivaTeleg" & Hora & "") = Tabla5.Rows(0)("CC_ReactivaTeleg" & Hora & "") + Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")
                                        End If
                                    Else
                                        'Si no hubiera resultados
                                        Dim Fila As DataRow
                                        Fila = Tabla5.NewRow
                                        'Hacemos la adicion de la nueva Fila al la Tabla5 de la base de datos , variando los valores
                                        Fila("Empresa") = CodigoEmpresa
                                        Fila("cliente") = CDec(Tabla.Rows(Recorrer_Tabla)("Cliente"))
                                        Fila("Agregacion") = Agregacion
                                        Fila("codigo") = Agregacion
                                        Fila("año") = txtAño.Text
                                        Fila("mes") = cmbMes.Text
                                        Fila("dia") = Dia
                                        Fila("Fecha") = Format(Tabla.Rows(Recorrer_Tabla)("FechaMed"), "dd/MM/yyyy")
                                        Fila("Abonado") = -1
                                        Fila("Regimen_Especial") = 0
                                        Fila("Perfilada") = 1
                                        Fila("CC_Agregacion") = Agregacion
                                        'En lugar de hacerlo a mano con las 24 horas con todos los campos como nulos lo hemos hecho con un 
                                        'bucle para toda la fila preparada en la table, es decir, para todas las horas del dia.
                                        For bucle = 1 To 25
                                            Fila("CC_Activa" & Format(bucle, "00") & "") = 0
                                            Fila("CC_Reactiva" & Format(bucle, "00") & "") = 0
                                            Fila("CC_ActivaTeleg" & Format(bucle, "00") & "") = 0
                                            Fila("CC_ReactivaTeleg" & Format(bucle, "00") & "") = 0
                                        Next
                                        'Introducimos los consumos y reactivas de la tabla TCurvas
                                        If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("activaeinc")) Then Fila("CC_Activa" & Hora & "") = Tabla.Rows(Recorrer_Tabla)("activaeinc")
                                        If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")) Then Fila("CC_Reactiva" & Hora & "") = Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")
                                        If Tabla.Rows(Recorrer_Tabla)("Telemedida") = "TG" Then
                                            If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("activaeinc")) Then Fila("CC_ActivaTeleg" & Hora & "") = Tabla.Rows(Recorrer_Tabla)("activaeinc")
                                            If Not IsDBNull(Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")) Then Fila("CC_ReactivaTeleg" & Hora & "") = Tabla.Rows(Recorrer_Tabla)("Reactiva1inc")
                                        End If
                                        'Creamos la Agregacion
                                        Fila("Distribuidora") = Agregacion.Substring(0, 4)
                                        Fila("Comercializadora") = Mid(Agregacion, 5, 4)
                                        Fila("Autoproductor") = Mid(Agregacion, 9, 1)
                                        Fila("Tension") = Mid(Agregacion, 10, 2)
                                        Fila("Tarifa") = Mid(Agregacion, 12, 2)
                                        Fila("DH") = Mid(Agregacion, 14, 2)
                                        Fila("TipoSuministro") = Mid(Agregacion, 16, 2)
                                        Tabla5.Rows.Add(Fila)
                                    End If
                                    'Actualizacion de la tabla  
                                    adp5.Update(Tabla5)
                                End If
                            End If
                        End If

                    End If
                    Rec_Total = Rec_Total + 1
                    ' Value is not reset between passes. When pass 2 sets a lower Maximum, the bar
                    ' clamps Value, and Rec_Total then counts up from 1 again.
                    Barra.Value = Rec_Total
                Next
            End If
            ' The curve table is released each pass, because pass 2 refills it with a different
            ' query.
            Tabla = Nothing
        Next
        Tabla = Nothing
        consumoclientesree = Nothing

        Exit Sub
Error1:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the company's distintasprovinciasREE value, or 0 when there is no row, the value is
    ''' null or the query fails. The return value 1 switches the province suffix on.
    ''' </summary>
    Public Function DistintasProvinciasREE() As Integer
        On Error Resume Next
        Dim Tabla As New DataTable
        Dim consulta As String
        consulta = "SELECT distintasprovinciasREE FROM empresa where codigoempresa = @Empresa"
        Dim select2 As New SqlCommand(consulta, db)
        select2.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        Dim adp2 As New SqlDataAdapter(select2)
        adp2.Fill(Tabla)
        ' Set after Fill so that, under Resume Next, a failed query still returns 0.
        DistintasProvinciasREE = 0
        If Tabla.Rows.Count <> 0 Then
            If Not IsDBNull(Tabla.Rows(0)("distintasprovinciasREE")) Then
                DistintasProvinciasREE = Tabla.Rows(0)("distintasprovinciasREE")
            End If

        End If
    End Function
End Class
