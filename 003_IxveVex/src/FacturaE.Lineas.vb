' Builds the detail lines of the electronic invoice `NumFactura` into `dtLineas` and totals their
' gross amounts into `totalimporteBruto`. `Llenalineas` reads one joined row of `FacturaPeaje`,
' `Lecturas` and `recibografico`. It turns each populated period text into a row: capacity,
' capacity charges, surcharges, access energy, energy, energy charges, indexed, constant energy,
' reactive and maximeter lines, in that order. It then adds tax, meter rental, management fee and
' territorial supplement rows from `dtFact` and any extra lines stored per invoice. `dtFact`,
' `NumFactura` and the open connection `Datos.db` must be ready before the call. Any exception
' only sets `errorGen`.
Imports System.Data.SqlClient

Partial Public Class FacturaE

    ''' <summary>
    ''' Needs `dtFact` already loaded with at least one row and `dtLineas` created without these
    ''' columns. Rows are appended in a fixed order, and `ImporteBruto` accumulates each row's gross
    ''' amount as it is added.
    ''' </summary>
    Private Sub Llenalineas()
        Try
            'llena el datatable dtlineas
            Dim dtAux As DataTable, dr As DataRow
            Dim potencia As Integer
            Dim potFact As Double, importeCalculo, importeLinea As Double, precioPotenciaLinea As Double
            Dim totalConsumo As Double, precioLinea As Double, importeBrutoAcumulado As Double
            ' Only the first returned row (`dtAux(0)`) is used below. If the invoice number
            ' matches nothing, that index throws and the Catch sets `errorGen`. The left join
            ' leaves the `Lecturas` columns null when there is no reading for the same company,
            ' year, month and subscriber.
            sql = "SELECT Recibografico.ivaalquiler,FacturaPeaje.*,Lecturas.Exceso,Lecturas.Aei,Lecturas.P1MaximetroAei,Lecturas.P2MaximetroAei,Lecturas.P3MaximetroAei,Lecturas.P4MaximetroAei,Lecturas.P5MaximetroAei,Lecturas.P6MaximetroAei FROM FacturaPeaje left join lecturas on FacturaPeaje.empresa=Lecturas.empresa and FacturaPeaje.Año=Lecturas.AñoLectura and FacturaPeaje.Mes=Lecturas.BimLectura and FacturaPeaje.CodAbonado=Lecturas.CodAbonado inner join recibografico on facturapeaje.empresa=recibografico.empresa and facturapeaje.año=recibografico.añolectura and facturapeaje.mes=recibografico.bimlectura and facturapeaje.codabonado=recibografico.codabonado and facturapeaje.numfactura=recibografico.numfactura WHERE facturapeaje.NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, Datos.db)
            ' A timeout of 0 lets the command run with no time limit; the later commands in this
            ' method do the same.
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = NumFactura
            dtAux = New DataTable
            da = New SqlDataAdapter(cmd)
            ' `Fill` opens and closes `Datos.db` itself if it is closed, unlike the
            ' `ExecuteScalar` calls further down.
            da.Fill(dtAux)
            ' The columns are added on every call, so a second call on the same `dtLineas` throws
            ' a duplicate-column exception and ends in the Catch with `errorGen` set.
            dtLineas.Columns.Add("Concepto", GetType(String))
            dtLineas.Columns.Add("Unidad", GetType(String))
            dtLineas.Columns.Add("Cantidad", GetType(Double))
            dtLineas.Columns.Add("Precio", GetType(Double))
            dtLineas.Columns.Add("Total", GetType(Double))
            dtLineas.Columns.Add("DtoText", GetType(String))
            dtLineas.Columns.Add("DtoImp", GetType(Double))
            dtLineas.Columns.Add("ImporteBruto", GetType(Double))
            dtLineas.Columns.Add("Iva", GetType(Double))
            ' Reset so the running total only reflects lines added by this call.
            ImporteBruto = 0

            ' Capacity lines: each period P1..P6 gets a row only when its text column is non-null
            ' and non-empty; other periods are skipped silently.
            For potencia = 1 To 6
                If Not IsDBNull(dtAux(0)("TextoPotP" & potencia)) Then
                    If dtAux(0)("TextoPotP" & potencia) <> "" Then
                        potFact = Double.Parse(dtAux(0)("PotFactP" & potencia))
                        ' The amount is rounded to 6 decimals, midpoint away from zero, through
                        ' `Decimal`, so the same value is used for the price and the Total.
                        ' Example: 12.3456789 becomes 12.345679.
                        importeCalculo = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(dtAux(0)("ImportePotP" & potencia))), 6, MidpointRounding.AwayFromZero))
                        ' Price is derived as amount / billed kW. With `Double` division a zero
                        ' quantity gives Infinity or NaN instead of an exception, and the next
                        ' line replaces that with the stored `PrecioPotP` price.
                        precioPotenciaLinea = importeCalculo / potFact
                        If potFact = 0 Then precioPotenciaLinea = Double.Parse(dtAux(0)("PrecioPotP" & potencia))
                        ' Example: 12.345679 / 4.6 = 2.6838432… which rounds to 2.683843.
                        precioPotenciaLinea = Convert.ToDouble(Decimal.Round(CDec(precioPotenciaLinea), 6, MidpointRounding.AwayFromZero))
                        dr = dtLineas.NewRow
                        dr("Concepto") = dtAux(0)("TextoPotP" & potencia)
                        dr("Unidad") = "kW"
                        ' The quantity is negated only when it is positive, the amount is negative
                        ' and the price is positive, so Cantidad × Precio keeps the sign of Total.
                        If potFact > 0 And importeCalculo < 0 And precioPotenciaLinea > 0 Then potFact = -potFact
                        dr("Cantidad") = potFact
                        dr("Precio") = precioPotenciaLinea
                        dr("Total") = importeCalculo
                        ' A discount is shown only when `Datos.CoD` (case-insensitive) is not "D"
                        ' and the discount text is non-null and non-empty. Otherwise the discount
                        ' columns stay null.
                        If Datos.CoD.ToUpper <> "D" AndAlso Not IsDBNull(dtAux(0)("TextoDtoPotP" & potencia)) AndAlso dtAux(0)("TextoDtoPotP" & potencia) <> "" Then
                            dr("DtoText") = dtAux(0)("TextoDtoPotP" & potencia)
                            ' The discount is stored as an absolute value, with null treated as 0,
                            ' so the subtraction below always reduces the line. Example: Total 100
                            ' and discount -5 give `DtoImp` 5 and `ImporteBruto` 95.
                            dr("DtoImp") = Math.Abs(Double.Parse(IIf(dtAux(0)("ImporteDtoPotP" & potencia) Is DBNull.Value, 0, dtAux(0)("ImporteDtoPotP" & potencia))))
                            importeBrutoAcumulado = Double.Parse(dr("Total")) - Double.Parse(dr("DtoImp"))
                            dr("ImporteBruto") = importeBrutoAcumulado
                        Else
                            dr("DtoText") = DBNull.Value
                            dr("DtoImp") = DBNull.Value
                            ' Without a discount the gross amount is the raw `ImportePotP` column,
                            ' not the 6-decimal rounded Total, and it may be null.
                            dr("ImporteBruto") = dtAux(0)("ImportePotP" & potencia)
                        End If
                        ' A null gross amount adds 0 to the running total.
                        ImporteBruto += IIf(dr("ImporteBruto") Is DBNull.Value, 0, dr("ImporteBruto"))
                        dtLineas.Rows.Add(dr)

                    End If 'TIENE DE VALOR EL TEXTO POTENCIA
                End If 'LA POTENCIA  TIENE DE VALOR EL TEXTO
            Next
            ' Capacity charge lines follow the same price derivation and sign rule as the capacity
            ' lines but never carry a discount.
            For potencia = 1 To 6
                If Not IsDBNull(dtAux(0)("TextoCargoPotP" & potencia)) Then
                    If dtAux(0)("TextoCargoPotP" & potencia) <> "" Then
                        potFact = Double.Parse(dtAux(0)("PotFactP" & potencia))
                        importeLinea = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(dtAux(0)("ImporteCargoPotP" & potencia))), 6, MidpointRounding.AwayFromZero))
                        precioPotenciaLinea = importeLinea / potFact
                        If potFact = 0 Then precioPotenciaLinea = Double.Parse(dtAux(0)("PrecioCargoPotP" & potencia))
                        precioPotenciaLinea = Convert.ToDouble(Decimal.Round(CDec(precioPotenciaLinea), 6, MidpointRounding.AwayFromZero))
                        dr = dtLineas.NewRow
                        dr("Concepto") = dtAux(0)("TextoCargoPotP" & potencia)
                        dr("Unidad") = "kW"
                        If potFact > 0 And importeLinea < 0 And precioPotenciaLinea > 0 Then potFact = -potFact
                        dr("Cantidad") = potFact
                        dr("Precio") = precioPotenciaLinea
                        dr("Total") = importeLinea
                        dr("DtoText") = DBNull.Value
                        dr("DtoImp") = DBNull.Value
                        dr("ImporteBruto") = dtAux(0)("ImporteCargoPotP" & potencia)
                        ImporteBruto += IIf(dr("ImporteBruto") Is DBNull.Value, 0, dr("ImporteBruto"))
                        dtLineas.Rows.Add(dr)
                    End If
                End If
            Next
            'INTRODUCIMOS EL IMPORTE  EMSD*
            If Not IsDBNull(dtAux(0)("ImportePotInfAñoP1")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoP2")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoP3")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoP4")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoP5")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoP6")) Then
                ' Fixed quantity of 1, so the price equals the summed amount.
                potFact = 1
                ' The six per-period surcharge amounts are summed with nulls as 0, then rounded to
                ' 6 decimals. The block is entered if any one of them is non-null.
                importeLinea = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(IIf(dtAux(0)("ImportePotInfAñoP1") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoP1"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoP2") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoP2"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoP3") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoP3"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoP4") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoP4"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoP5") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoP5"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoP6") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoP6")))), 6, MidpointRounding.AwayFromZero))
                precioPotenciaLinea = importeLinea / potFact
                If importeLinea <> 0 Then 'No generamos fila si el importe de la línea es 0
                    precioPotenciaLinea = Convert.ToDouble(Decimal.Round(CDec(precioPotenciaLinea), 6, MidpointRounding.AwayFromZero))
                    dr = dtLineas.NewRow
                    dr("Concepto") = "% Recargo potencia inferior a 1 anio"
                    dr("Unidad") = ""
                    If potFact > 0 And importeLinea < 0 And precioPotenciaLinea > 0 Then potFact = -potFact
                    dr("Cantidad") = potFact
                    dr("Precio") = precioPotenciaLinea
                    dr("Total") = importeLinea
                    dr("DtoText") = DBNull.Value
                    dr("DtoImp") = DBNull.Value
                    dr("ImporteBruto") = importeLinea
                    ImporteBruto += IIf(dr("ImporteBruto") Is DBNull.Value, 0, dr("ImporteBruto"))
                    dtLineas.Rows.Add(dr)
                End If
            End If
            'INTRODUCIMOS EN IMPORTE REGULADOR
            If Not IsDBNull(dtAux(0)("ImportePotInfAñoRegulaP1")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoRegulaP2")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoRegulaP3")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoRegulaP4")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoRegulaP5")) Or Not IsDBNull(dtAux(0)("ImportePotInfAñoRegulaP6")) Then
                ' Same construction as the previous surcharge block, using the `Regula` columns.
                ' Both blocks emit the same concept text, so an invoice can show two rows with
                ' identical descriptions.
                potFact = 1
                importeLinea = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(IIf(dtAux(0)("ImportePotInfAñoRegulaP1") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoRegulaP1"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoRegulaP2") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoRegulaP2"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoRegulaP3") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoRegulaP3"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoRegulaP4") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoRegulaP4"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoRegulaP5") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoRegulaP5"))) + Double.Parse(IIf(dtAux(0)("ImportePotInfAñoRegulaP6") Is DBNull.Value, 0, dtAux(0)("ImportePotInfAñoRegulaP6")))), 6, MidpointRounding.AwayFromZero))
                precioPotenciaLinea = importeLinea / potFact
                If importeLinea <> 0 Then 'No generamos fila si el importe de la línea es 0
                    precioPotenciaLinea = Convert.ToDouble(Decimal.Round(CDec(precioPotenciaLinea), 6, MidpointRounding.AwayFromZero))
                    dr = dtLineas.NewRow
                    dr("Concepto") = "% Recargo potencia inferior a 1 anio"
                    dr("Unidad") = ""
                    If potFact > 0 And importeLinea < 0 And precioPotenciaLinea > 0 Then potFact = -potFact
                    dr("Cantidad") = potFact
                    dr("Precio") = precioPotenciaLinea
                    dr("Total") = importeLinea
                    dr("DtoText") = DBNull.Value
                    dr("DtoImp") = DBNull.Value
                    dr("ImporteBruto") = importeLinea
                    ImporteBruto += IIf(dr("ImporteBruto") Is DBNull.Value, 0, dr("ImporteBruto"))
                    dtLineas.Rows.Add(dr)
                End If
            End If
            'CONSUMOS
            sql = "select PtsPotencia FROM ReciboGrafico WHERE NumFactura=@NumFactura"
            ' `PtsPotencia` decides whether access energy lines are generated at all.
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = NumFactura
            ' `ExecuteScalar` runs the query twice here, and it needs `Datos.db` to be open
            ' already. Access energy rows are produced only when the value is neither null nor 0.
            If cmd.ExecuteScalar IsNot DBNull.Value AndAlso Not cmd.ExecuteScalar = 0 Then

                For potencia = 1 To 6
                    If Not IsDBNull(dtAux(0)("TextoEnerAccesoP" & potencia)) Then
                        If dtAux(0)("TextoEnerAccesoP" & potencia) <> "" Then
                            totalConsumo = Double.Parse(dtAux(0)("TotConsumoP" & potencia))
                            importeCalculo = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(dtAux(0)("ImporteEnerAccesoP" & potencia))), 6, MidpointRounding.AwayFromZero))
                            ' The price is derived as amount / consumption, and a zero consumption
                            ' falls back to the stored `PrecioEnerAccesoP` price on the next line.
                            precioLinea = importeCalculo / totalConsumo
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioEnerAccesoP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            ' After the price is rounded, the quantity is recomputed so that
                            ' quantity × price reproduces the amount. Example: amount 10 and
                            ' consumption 3 give price 3.333333; 3 × 3.333333 = 9.999999 ≠ 10, so
                            ' the quantity becomes 10 / 3.333333 ≈ 3.0000003.
                            If totalConsumo * precioLinea <> importeCalculo Then totalConsumo = importeCalculo / precioLinea
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoEnerAccesoP" & potencia)
                            dr("Unidad") = "kWh"
                            If totalConsumo > 0 And importeCalculo < 0 And precioLinea > 0 Then totalConsumo = -totalConsumo
                            dr("Cantidad") = totalConsumo
                            dr("Precio") = precioLinea
                            dr("Total") = importeCalculo
                            ' Unlike the capacity lines, this condition does not test for empty
                            ' text, so an empty non-null `TextoDtoEnerP` still produces a discount
                            ' with an empty description.
                            If Datos.CoD.ToUpper <> "D" AndAlso Not IsDBNull(dtAux(0)("TextoDtoEnerP" & potencia)) Then
                                dr("DtoText") = dtAux(0)("TextoDtoEnerP" & potencia)
                                dr("DtoImp") = Math.Abs(Double.Parse(IIf(dtAux(0)("ImporteDtoEnerP" & potencia) Is DBNull.Value, 0, dtAux(0)("ImporteDtoEnerP" & potencia))))
                                importeBrutoAcumulado = Double.Parse(dr("Total")) - Double.Parse(dr("DtoImp"))
                                dr("ImporteBruto") = importeBrutoAcumulado
                            Else
                                dr("DtoText") = DBNull.Value
                                dr("DtoImp") = DBNull.Value
                                dr("ImporteBruto") = dtAux(0)("ImporteEnerAccesoP" & potencia)
                            End If
                            ' The running total adds the gross amount with no null substitution.
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                Next

            End If

            ' The discriminator text selects the energy layout below. A value of "3" folds the six
            ' periods into three.
            sql = "select textodisriminador from recibografico WHERE NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = NumFactura
            Dim reglamentario As String = ""
            ' `ExecuteScalar` is called twice. When the value is null, `reglamentario` stays empty
            ' and the six-period branch runs.
            If cmd.ExecuteScalar IsNot System.DBNull.Value Then
                reglamentario = CType(cmd.ExecuteScalar, String)
            End If

            If reglamentario = "3" Then

                ' Three-period layout: energy period n is billed with consumption from periods n
                ' and n+3, so P1 pairs with P4, P2 with P5, and P3 with P6.
                For potencia = 1 To 3
                    If Not IsDBNull(dtAux(0)("TextoEnerP" & potencia)) Then
                        If dtAux(0)("TextoEnerP" & potencia) <> "" Then
                            totalConsumo = Double.Parse(dtAux(0)("TotConsumoP" & potencia) + dtAux(0)("TotConsumoP" & potencia + 3))
                            ' In this branch the amount is not rounded to 6 decimals before use.
                            importeLinea = Double.Parse(dtAux(0)("ImporteEnerP" & potencia))
                            precioLinea = importeLinea / totalConsumo
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioEnerP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            ' When quantity × rounded price does not reproduce the amount, the
                            ' stored `PrecioEnerP` is used as is, and the quantity is left
                            ' unchanged. This is the reverse of the access energy handling, which
                            ' adjusts the quantity. The stored price can be positive while the
                            ' amount is negative, which makes the sign rule below negate the
                            ' quantity.
                            If totalConsumo * precioLinea <> importeLinea Then precioLinea = dtAux(0)("PrecioEnerP" & potencia)
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoEnerP" & potencia)
                            dr("Unidad") = "kWh"
                            If totalConsumo > 0 And importeLinea < 0 And precioLinea > 0 Then totalConsumo = -totalConsumo
                            dr("Cantidad") = totalConsumo
                            dr("Precio") = precioLinea
                            dr("Total") = importeLinea
                            If Datos.CoD.ToUpper <> "D" AndAlso Not IsDBNull(dtAux(0)("TextoDtoEnerP" & potencia)) AndAlso dtAux(0)("TextoDtoEnerP" & potencia) <> "" Then
                                dr("DtoText") = dtAux(0)("TextoDtoEnerP" & potencia)
                                dr("DtoImp") = Math.Abs(Double.Parse(IIf(dtAux(0)("ImporteDtoEnerP" & potencia) Is DBNull.Value, 0, dtAux(0)("ImporteDtoEnerP" & potencia))))
                                importeBrutoAcumulado = Double.Parse(dr("Total")) - Double.Parse(dr("DtoImp"))
                                dr("ImporteBruto") = importeBrutoAcumulado
                            Else
                                dr("DtoText") = DBNull.Value
                                dr("DtoImp") = DBNull.Value
                                dr("ImporteBruto") = dtAux(0)("ImporteEnerP" & potencia)
                            End If
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                Next

                'cargo consumo
                For potencia = 1 To 3
                    If Not IsDBNull(dtAux(0)("TextoCargoEnerP" & potencia)) Then
                        If dtAux(0)("TextoCargoEnerP" & potencia) <> "" Then
                            totalConsumo = Double.Parse(dtAux(0)("TotConsumoP" & potencia) + dtAux(0)("TotConsumoP" & potencia + 3))
                            importeLinea = Double.Parse(dtAux(0)("ImporteCargoEnerP" & potencia))
                            precioLinea = importeLinea / totalConsumo
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioCargoEnerP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            If totalConsumo * precioLinea <> importeLinea Then precioLinea = dtAux(0)("PrecioCargoEnerP" & potencia)
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoCargoEnerP" & potencia)
                            dr("Unidad") = "kWh"
                            If totalConsumo > 0 And importeLinea < 0 And precioLinea > 0 Then totalConsumo = -totalConsumo
                            dr("Cantidad") = totalConsumo
                            dr("Precio") = precioLinea
                            dr("Total") = importeLinea
                            dr("DtoText") = DBNull.Value
                            dr("DtoImp") = DBNull.Value
                            dr("ImporteBruto") = dtAux(0)("ImporteCargoEnerP" & potencia)
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                Next


            Else

                ' Six-period layout: each period uses its own consumption. The amount is rounded
                ' to 6 decimals, as in the capacity lines.
                For potencia = 1 To 6
                    If Not IsDBNull(dtAux(0)("TextoEnerP" & potencia)) Then
                        If dtAux(0)("TextoEnerP" & potencia) <> "" Then
                            totalConsumo = Double.Parse(dtAux(0)("TotConsumoP" & potencia))
                            importeCalculo = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(dtAux(0)("ImporteEnerP" & potencia))), 6, MidpointRounding.AwayFromZero))

                            precioLinea = importeCalculo / totalConsumo
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioEnerP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioEnerP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            ' If quantity × price misses the rounded amount, the stored price
                            ' replaces the derived one, and Total keeps the rounded amount.
                            If totalConsumo * precioLinea <> importeCalculo Then precioLinea = dtAux(0)("PrecioEnerP" & potencia)
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoEnerP" & potencia)
                            dr("Unidad") = "kWh"
                            If totalConsumo > 0 And importeCalculo < 0 And precioLinea > 0 Then totalConsumo = -totalConsumo
                            dr("Cantidad") = totalConsumo
                            dr("Precio") = precioLinea
                            dr("Total") = importeCalculo
                            ' Same discount rule as the capacity lines: `CoD` not "D" and
                            ' non-empty discount text.
                            If Datos.CoD.ToUpper <> "D" AndAlso Not IsDBNull(dtAux(0)("TextoDtoEnerP" & potencia)) AndAlso dtAux(0)("TextoDtoEnerP" & potencia) <> "" Then
                                dr("DtoText") = dtAux(0)("TextoDtoEnerP" & potencia)
                                dr("DtoImp") = Math.Abs(Double.Parse(IIf(dtAux(0)("ImporteDtoEnerP" & potencia) Is DBNull.Value, 0, dtAux(0)("ImporteDtoEnerP" & potencia))))
                                importeBrutoAcumulado = Double.Parse(dr("Total")) - Double.Parse(dr("DtoImp"))
                                dr("ImporteBruto") = importeBrutoAcumulado
                            Else
                                dr("DtoText") = DBNull.Value
                                dr("DtoImp") = DBNull.Value
                                dr("ImporteBruto") = dtAux(0)("ImporteEnerP" & potencia)
                            End If
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                Next

                'cargo consumo
                For potencia = 1 To 6
                    If Not IsDBNull(dtAux(0)("TextoCargoEnerP" & potencia)) Then
                        If dtAux(0)("TextoCargoEnerP" & potencia) <> "" Then
                            totalConsumo = Double.Parse(dtAux(0)("TotConsumoP" & potencia))
                            importeLinea = Convert.ToDouble(Decimal.Round(CDec(Double.Parse(dtAux(0)("ImporteCargoEnerP" & potencia))), 6, MidpointRounding.AwayFromZero))
                            precioLinea = importeLinea / totalConsumo
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioCargoEnerP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            If totalConsumo = 0 Then precioLinea = Double.Parse(dtAux(0)("PrecioCargoEnerP" & potencia))
                            precioLinea = Convert.ToDouble(Decimal.Round(CDec(precioLinea), 6, MidpointRounding.AwayFromZero))
                            If totalConsumo * precioLinea <> importeLinea Then precioLinea = dtAux(0)("PrecioCargoEnerP" & potencia)
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoCargoEnerP" & potencia)
                            dr("Unidad") = "kWh"
                            If totalConsumo > 0 And importeLinea < 0 And precioLinea > 0 Then totalConsumo = -totalConsumo
                            dr("Cantidad") = totalConsumo
                            dr("Precio") = precioLinea
                            dr("Total") = importeLinea
                            dr("DtoText") = DBNull.Value
                            dr("DtoImp") = DBNull.Value
                            dr("ImporteBruto") = dtAux(0)("ImporteCargoEnerP" & potencia)
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                Next
            End If

            ' The indexed line is produced only when `CoD` is not "D" and `IndexadoImporte` is
            ' non-null and non-zero.
            If Datos.CoD.ToUpper <> "D" Then
                If Not IsDBNull(dtAux(0)("IndexadoImporte")) Then
                    If dtAux(0)("IndexadoImporte") <> 0 Then
                        'Si el importe indexado no es cero generamos una linea con su importe
                        Dim acumuladoTotalConsumoParaCoeficiente As Double = 0
                        ' The quantity is the total consumption over all six periods, skipping
                        ' nulls.
                        For potencia = 1 To 6
                            If Not IsDBNull(dtAux(0)("TotConsumoP" & potencia)) Then
                                acumuladoTotalConsumoParaCoeficiente += dtAux(0)("TotConsumoP" & potencia)
                            End If
                        Next potencia
                        dr = dtLineas.NewRow
                        dr("Concepto") = "Importe Indexado"
                        dr("Unidad") = "kWh"
                        dr("Cantidad") = acumuladoTotalConsumoParaCoeficiente
                        ' The price is the indexed amount per kWh, or 0 when there is no
                        ' consumption. Example: 30 over 100 + 200 kWh gives 0.1. `IIf` evaluates
                        ' both branches, so the division is also computed when the sum is 0.
                        dr("Precio") = IIf(acumuladoTotalConsumoParaCoeficiente <> 0, dtAux(0)("IndexadoImporte") / acumuladoTotalConsumoParaCoeficiente, 0)
                        dr("Total") = dtAux(0)("IndexadoImporte")
                        dr("DtoText") = DBNull.Value
                        dr("DtoImp") = DBNull.Value
                        dr("ImporteBruto") = dtAux(0)("IndexadoImporte")
                        ImporteBruto += dr("ImporteBruto")
                        dtLineas.Rows.Add(dr)
                    End If
                End If
            End If

            'ENERGIA CONSTANTE
            For potencia = 1 To 6
                If Datos.CoD.ToUpper <> "D" Then
                    If Not IsDBNull(dtAux(0)("TextoEnergiaConstanteP" & potencia)) Then
                        If dtAux(0)("TextoEnergiaConstanteP" & potencia) <> "" Then
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoEnergiaConstanteP" & potencia)
                            dr("Unidad") = "kWh"
                            dr("Cantidad") = dtAux(0)("TotConsumoP" & potencia)
                            ' The price is the amount divided by that period's consumption, or 0
                            ' when the consumption is 0. The Total is the stored amount, not
                            ' quantity × price.
                            dr("Precio") = IIf(dtAux(0)("TotConsumoP" & potencia) <> 0, dtAux(0)("ImporteEnergiaConstanteP" & potencia) / dtAux(0)("TotConsumoP" & potencia), 0)
                            dr("Total") = dtAux(0)("ImporteEnergiaConstanteP" & potencia)
                            dr("DtoText") = DBNull.Value
                            dr("DtoImp") = DBNull.Value
                            dr("ImporteBruto") = dtAux(0)("ImporteEnergiaConstanteP" & potencia)
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                End If
            Next


            ' Reactive lines follow the same discriminator: 3 periods for "3", otherwise 6.
            If reglamentario = "3" Then
                For potencia = 1 To 3
                    'reactiva
                    If Not IsDBNull(dtAux(0)("TextoReacP" & potencia)) Then
                        If dtAux(0)("TextoReacP" & potencia) <> "" Then
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoReacP" & potencia)
                            dr("Unidad") = "kWArh"
                            ' Reactive rows use quantity 1, so Precio, Total and `ImporteBruto`
                            ' all equal the stored amount.
                            dr("Cantidad") = 1
                            dr("Precio") = dtAux(0)("ImporteReacP" & potencia)
                            dr("Total") = dtAux(0)("ImporteReacP" & potencia)
                            dr("DtoText") = DBNull.Value
                            dr("DtoImp") = DBNull.Value
                            dr("ImporteBruto") = dtAux(0)("ImporteReacP" & potencia)
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If
                Next
            Else
                For potencia = 1 To 6
                    'reactiva
                    If Not IsDBNull(dtAux(0)("TextoReacP" & potencia)) Then
                        If dtAux(0)("TextoReacP" & potencia) <> "" Then
                            dr = dtLineas.NewRow
                            dr("Concepto") = dtAux(0)("TextoReacP" & potencia)
                            dr("Unidad") = "kWArh"
                            dr("Cantidad") = 1
                            dr("Precio") = dtAux(0)("ImporteReacP" & potencia)
                            dr("Total") = dtAux(0)("ImporteReacP" & potencia)
                            dr("DtoText") = DBNull.Value
                            dr("DtoImp") = DBNull.Value
                            dr("ImporteBruto") = dtAux(0)("ImporteReacP" & potencia)
                            ImporteBruto += dr("ImporteBruto")
                            dtLineas.Rows.Add(dr)
                        End If
                    End If

                Next

            End If
            ' Maximeter lines take their price and Total directly from stored columns. Only the
            ' displayed quantity is chosen here.
            For potencia = 1 To 6
                If Not IsDBNull(dtAux(0)("TextoMaxP" & potencia)) Then
                    If dtAux(0)("TextoMaxP" & potencia) <> "" Then
                        dr = dtLineas.NewRow
                        dr("Concepto") = dtAux(0)("TextoMaxP" & potencia)
                        dr("Unidad") = "kW"
                        ' `Exceso` = "S" takes precedence, then `Aei` = "S". Both use the period's
                        ' `MaximetroAei` reading, with null as 0. These columns come from the
                        ' left-joined `Lecturas` row and are null when no reading matched.
                        If Not IsDBNull(dtAux(0)("Exceso")) AndAlso dtAux(0)("Exceso") = "S" Then
                            If Not IsDBNull(dtAux(0)("P" & potencia & "MaximetroAei")) Then
                                dr("Cantidad") = dtAux(0)("P" & potencia & "MaximetroAei")
                            Else
                                dr("Cantidad") = 0
                            End If
                        ElseIf Not IsDBNull(dtAux(0)("Aei")) AndAlso dtAux(0)("Aei") = "S" Then
                            If Not IsDBNull(dtAux(0)("P" & potencia & "MaximetroAei")) Then
                                dr("Cantidad") = dtAux(0)("P" & potencia & "MaximetroAei")
                            Else
                                dr("Cantidad") = 0
                            End If
                        Else
                            If Not IsDBNull(dtAux(0)("PotMaxP" & potencia)) Then
                                ' Otherwise the quantity is the square root of `PotMaxP`, rounded
                                ' to 2 decimals. Example: 20.25 gives 4.5.
                                dr("Cantidad") = Math.Round(Math.Sqrt(dtAux(0)("PotMaxP" & potencia)), 2)
                            Else
                                dr("Cantidad") = 0
                            End If
                        End If

                        dr("Precio") = dtAux(0)("PrecioMaxP" & potencia)
                        dr("Total") = dtAux(0)("ImporteMaxP" & potencia)
                        dr("DtoText") = DBNull.Value
                        dr("DtoImp") = DBNull.Value
                        dr("ImporteBruto") = dtAux(0)("ImporteMaxP" & potencia)
                        ImporteBruto += dr("ImporteBruto")
                        dtLineas.Rows.Add(dr)
                    End If
                End If

            Next
            ' The tax line is built from `dtFact` rather than `dtAux`, so `dtFact(0)` must already
            ' hold this invoice's totals.
            If Not IsDBNull(dtFact(0)("totalimpuesto")) Then
                dr = dtLineas.NewRow
                ' The description shows the rate (8 decimals), the base (2 decimals) and the
                ' coefficient (8 decimals) joined into one text.
                dr("Concepto") = Math.Round(dtFact(0)("impuesto"), 8) & " % Sobre " & Math.Round(dtFact(0)("simpuesto"), 2) & " x " & Math.Round(dtFact(0)("coeficiente"), 8)
                dr("Unidad") = "kWh"
                ' The string "1" is stored in the `Double` quantity column.
                dr("Cantidad") = "1"
                dr("Precio") = dtFact(0)("totalimpuesto")
                dr("Total") = dtFact(0)("totalimpuesto")
                dr("DtoText") = DBNull.Value
                dr("DtoImp") = DBNull.Value
                dr("ImporteBruto") = dtFact(0)("totalimpuesto")
                ImporteBruto += dr("ImporteBruto")
                dtLineas.Rows.Add(dr)
            End If
            ' The meter rental line is added only when the amount is non-null and non-zero. It is
            ' the only built-in line that sets `Iva`, taken from `dtFact`'s `IvaAlquiler`.
            If Not IsDBNull(dtFact(0)("talqreac")) AndAlso dtFact(0)("talqreac") <> 0 Then
                dr = dtLineas.NewRow
                dr("Concepto") = "Alquiler Equipo de Medida"
                dr("Unidad") = "kWh"
                dr("Cantidad") = "1"
                dr("Precio") = dtFact(0)("talqreac")
                dr("Total") = dtFact(0)("talqreac")
                dr("DtoText") = DBNull.Value
                dr("DtoImp") = DBNull.Value
                dr("ImporteBruto") = dtFact(0)("talqreac")
                dr("iva") = dtFact(0)("IvaAlquiler")
                ImporteBruto += dr("ImporteBruto")
                dtLineas.Rows.Add(dr)
            End If
            If Not IsDBNull(dtFact(0)("ConceptoAdicional")) Then
                ' Matches by prefix: the first 21 characters must equal "Honorarios de Gestión"
                ' exactly, accent included. Any suffix after that is ignored, and the row uses a
                ' fixed description.
                If Left(dtFact(0)("ConceptoAdicional"), 21) = "Honorarios de Gestión" Then
                    If Not IsDBNull(dtFact(0)("ImporteAdicional")) AndAlso dtFact(0)("ImporteAdicional") <> 0 Then
                        dr = dtLineas.NewRow
                        dr("Concepto") = "Honorarios Gestion"
                        dr("Unidad") = DBNull.Value
                        dr("Cantidad") = 1
                        dr("Precio") = dtFact(0)("ImporteAdicional")
                        dr("Total") = dtFact(0)("ImporteAdicional")
                        dr("DtoText") = DBNull.Value
                        dr("DtoImp") = DBNull.Value
                        dr("ImporteBruto") = dtFact(0)("ImporteAdicional")
                        ImporteBruto += dr("ImporteBruto")
                        dtLineas.Rows.Add(dr)
                    End If
                End If

            End If
            If Not IsDBNull(dtFact(0)("boe2013importetotal")) Then
                ' The supplement line is added for a non-null, non-zero `boe2013importetotal`,
                ' with quantity 1 and no unit.
                If Not IsDBNull(dtFact(0)("boe2013importetotal")) And dtFact(0)("boe2013importetotal") <> 0 Then
                    dr = dtLineas.NewRow
                    dr("Concepto") = "Suplementos Territoriales"
                    dr("Unidad") = DBNull.Value
                    dr("Cantidad") = 1
                    dr("Precio") = dtFact(0)("boe2013importetotal")
                    dr("Total") = dtFact(0)("boe2013importetotal")
                    dr("DtoText") = DBNull.Value
                    dr("DtoImp") = DBNull.Value
                    dr("ImporteBruto") = dtFact(0)("boe2013importetotal")
                    ImporteBruto += dtFact(0)("boe2013importetotal")
                    dtLineas.Rows.Add(dr)
                End If
            End If

            ' Extra stored lines are appended last and only when `CoD` is not "D". The query has
            ' no ORDER BY, so their order is whatever the server returns.
            If Datos.CoD.ToUpper <> "D" Then
                sql = "SELECT * FROM FacturaPeajeLineas WHERE NumFactura=@NumFactura"
                cmd = New SqlCommand(sql, Datos.db)
                cmd.CommandTimeout = 0
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = NumFactura
                Dim dt As DataTable = New DataTable
                da = New SqlDataAdapter(cmd)
                da.Fill(dt)
                For Each row In dt.Rows
                    ' These rows leave `Unidad`, `DtoText` and `DtoImp` unset, so they stay null.
                    ' Their gross amount equals `Importe`, and `iva` is copied per line.
                    dr = dtLineas.NewRow
                    dr("Concepto") = row("Descripcion")
                    dr("Cantidad") = row("Cantidad")
                    dr("Precio") = row("PrecioUnitario")
                    dr("Total") = row("Importe")
                    dr("ImporteBruto") = row("Importe")
                    dr("iva") = row("iva")
                    ImporteBruto += dr("ImporteBruto")
                    dtLineas.Rows.Add(dr)
                Next
            End If


            ' The total is published only after every line is built. When an exception occurs,
            ' `totalimporteBruto` keeps its previous value.
            totalimporteBruto = ImporteBruto
        Catch ex As Exception
            ' The exception is swallowed. Any rows added before the failure stay in `dtLineas`,
            ' and callers must check `errorGen`.
            errorGen = True
        End Try
    End Sub

End Class
