' Builds three semicolon-separated text files for a yearly report, one per routine, for the
' company in CodigoEmpresa over the shared connection db. Each routine follows the same order. It
' reads source rows with a parameterised query and stops with a warning if there are none. It then
' drops and recreates its working table, loads that empty table's schema into a DataTable, and
' fills new rows in memory. Finally it writes those rows to a file under AppPath(True), named with
' the company code from CodigoEmpR1 and the previous calendar year, and reports any exception in a
' message box.
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Exports installed transformers, joined to their centre, as the B21 file.
    ''' </summary>
    Private Sub FormularioB21()
        Try

            Dim Dis As String = CodigoEmpR1(CodigoEmpresa)
            ' The inner join drops transformers with no matching centre. The left join keeps
            ' transformers whose power code has no entry, with a null potenciaTrafo. The literal
            ' CINI column is never read; cini comes from Centros.Codigocini.
            Dim sentizaje As String = "Select centros.nudo, centros.Potencia, centros.Tension, centros.TipoInstalacion, t.Centro, '' as CINI, t.CodigoInterno as maquina, p.Potencia as potenciaTrafo, t.Titularidad,t.estado,t.fechainstalacion,Centros.Codigocini " _
                & " from TransformadoresBajaMedia t " _
                & " inner join centros on t.Empresa=centros.empresa and t.Centro = centros.codcentro " _
                & " left join InstalacionesPotencias p on t.Empresa=p.Empresa and t.Potencia=p.Codigo " _
                & " where t.empresa= @empresa and t.Estado = 'I' "

            Dim sqlcom As New SqlCommand(sentizaje, db)
            sqlcom.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim DAm As New SqlDataAdapter(sqlcom)
            Dim DTm As New DataTable
            DAm.Fill(DTm)

            If DTm.Rows.Count = 0 Then
                MsgBox("Formulario B21 - No hay datos para procesar Fichero.", vbExclamation)
                Exit Sub
            End If


            ' Dropping fails when the table does not exist yet, for example on a first run. The
            ' empty Catch swallows that so the CREATE below still runs.
            Dim sqlcmd As New SqlClient.SqlCommand("Drop table " & nombretablaB21 & "", db)
            Try
                sqlcmd.ExecuteNonQuery()
            Catch

            End Try

            sqlcmd.CommandText = "CREATE TABLE " & nombretablaB21 & " (nudo nvarchar(20), ct nvarchar(20), cini nvarchar(8),maquina nvarchar(20),  tension nvarchar(12), tipo nvarchar(1), potencia float, perdidasvacio float, perdidascortocircuito float, propiedad nvarchar(1), año int,Operacion nvarchar(1))"
            sqlcmd.ExecuteNonQuery()

            ' Reading the freshly created table returns no rows, but it gives DTt the table's
            ' columns, so NewRow produces rows with those columns.
            Dim ssql As String = "Select * from " & nombretablaB21 & ""

            Dim sqlcomt As New SqlCommand(ssql, db)
            Dim DAt As New SqlDataAdapter(sqlcomt)
            Dim DTt As New DataTable
            DAt.Fill(DTt)
            Dim Scb As New SqlCommandBuilder(DAt)
            For Each dr As DataRow In DTm.Rows
                Dim newrowt As DataRow = DTt.NewRow
                ' A transformer whose centre has no node code uses the centre code as its node.
                If dr("Nudo") Is DBNull.Value Then
                    newrowt("nudo") = dr("Centro")
                Else
                    newrowt("nudo") = dr("Nudo")
                End If
                newrowt("ct") = dr("Centro")
                newrowt("cini") = dr("CodigoCINI")

                newrowt("maquina") = dr("maquina").ToString
                ' ToString of a DBNull is an empty string, so a missing power becomes DBNull
                ' rather than a value.
                If Not dr("potenciaTrafo").ToString = "" Then
                    newrowt("potencia") = dr("potenciaTrafo")
                Else
                    newrowt("potencia") = DBNull.Value
                End If
                newrowt("perdidasvacio") = DBNull.Value
                newrowt("perdidascortocircuito") = DBNull.Value
                ' A value of "P" gives "1", any other non-empty value gives "0", and null or empty
                ' gives "1". For example, a Titularidad of "A" is stored as "0".
                If Not dr("Titularidad").ToString = "" Then
                    If dr("Titularidad").ToString = "P" Then
                        newrowt("propiedad") = "1"
                    Else
                        newrowt("propiedad") = "0"
                    End If
                Else
                    newrowt("propiedad") = "1"
                End If

                ' The query keeps only state 'I', so in this routine every row falls to Case Else
                ' and gets 1.
                Select Case dr("Estado").ToString
                    Case "A" ' ALTAS
                        newrowt("Operacion") = 0
                    Case Else
                        newrowt("Operacion") = 1
                End Select

                If Not dr("FechaInstalacion") Is DBNull.Value Then
                    ' This is a late-bound call on the date, giving its calendar year. A null date
                    ' leaves año null, and the file field stays empty.
                    newrowt("año") = dr("FechaInstalacion").year
                End If

                DTt.Rows.Add(newrowt)
            Next

            ' The name has a fixed "CIR8_2021_B21_" prefix plus the company code and the previous
            ' year, so rerunning in the same year replaces the same file.
            Dim objWriter As New System.IO.StreamWriter(AppPath(True) & "\CIR8_2021_B21_" & Dis & "_" & Now.Year - 1 & ".txt", False) 'FALSE ES PARA QUE BORRE EL EXISTENTE

            ' Each line is ct;maquina;cini;potencia;año;Operacion. The nudo, propiedad and loss
            ' columns are filled in the table but not written.
            For Each dr As DataRow In DTt.Rows
                objWriter.Write(IIf(Not dr("ct").ToString = "", dr("ct").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("maquina").ToString = "", dr("maquina").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("cini").ToString = "", dr("cini").ToString, "") & ";")
                If Not dr("potencia").ToString = "" Then
                    ' The value passes through its current-culture string form and back, then
                    ' prints with three decimals. For example, 630 becomes 630.000, with a comma
                    ' separator under a culture that uses one.
                    objWriter.Write(IIf(Not dr("potencia").ToString = "", Format(Double.Parse(dr("potencia")), "0.000"), "") & ";")
                Else
                    objWriter.Write(";")
                End If
                objWriter.Write(IIf(Not dr("año").ToString = "", dr("año").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("Operacion").ToString = "", dr("Operacion").ToString, "") & vbNewLine)
            Next

            ' Close flushes the buffered text. An exception in the loop jumps to the handler
            ' before this line.
            objWriter.Close()

            MessageBox.Show("Formulario B21 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Exports every substation record of the company, whatever its state, as the B3 file. The flow
    ''' matches B21, but the CINI is computed rather than read.
    ''' </summary>
    Private Sub FormularioB3()
        Try

            Dim Dis As String = CodigoEmpR1(CodigoEmpresa)
            Dim sentizaje As String = "Select *  from SubestacionDatos  " _
                & " where empresa= @empresa  "

            Dim sqlcom As New SqlCommand(sentizaje, db)
            sqlcom.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim DAm As New SqlDataAdapter(sqlcom)
            Dim DTm As New DataTable
            DAm.Fill(DTm)

            If DTm.Rows.Count = 0 Then
                MsgBox("Formulario B3 - No hay datos para procesar Fichero.", vbExclamation)
                Exit Sub
            End If


            ' A missing table makes the drop fail. That failure is ignored so creation can
            ' proceed.
            Dim sqlcmd As New SqlClient.SqlCommand("Drop table " & nombretablaB3 & "", db)
            Try
                sqlcmd.ExecuteNonQuery()
            Catch

            End Try

            ' This table has an extra Celda column, which the loop below leaves null.
            sqlcmd.CommandText = "CREATE TABLE " & nombretablaB3 & " (nudo nvarchar(22), ct nvarchar(22), cini nvarchar(8), Celda nvarchar(22),maquina nvarchar(22),  tension nvarchar(12), tipo nvarchar(1), potencia float, perdidasvacio float, perdidascortocircuito float, propiedad nvarchar(1), año int,Operacion nvarchar(1))"
            sqlcmd.ExecuteNonQuery()

            Dim ssql As String = "Select * from " & nombretablaB3 & ""

            Dim sqlcomt As New SqlCommand(ssql, db)
            Dim DAt As New SqlDataAdapter(sqlcomt)
            Dim DTt As New DataTable
            DAt.Fill(DTt)
            Dim Scb As New SqlCommandBuilder(DAt)
            ' Because the query is SELECT *, every column named below must exist in
            ' SubestacionDatos. If one is missing, the row indexer throws, and the outer handler
            ' shows the message.
            For Each dr As DataRow In DTm.Rows
                Dim newrowt As DataRow = DTt.NewRow
                If dr("Nudo") Is DBNull.Value Then
                    newrowt("nudo") = dr("Centro")
                Else
                    newrowt("nudo") = dr("Nudo")
                End If
                newrowt("ct") = dr("Centro")
                ' The CINI is derived by getCINIFrm11 from the power, installation type and
                ' voltage, each passed as its string form.
                newrowt("cini") = getCINIFrm11(dr("Potencia").ToString, dr("TipoInstalacion").ToString, dr("Tension").ToString)

                newrowt("maquina") = dr("maquina").ToString
                If Not dr("potencia").ToString = "" Then
                    newrowt("potencia") = dr("potencia")
                Else
                    newrowt("potencia") = DBNull.Value
                End If
                newrowt("perdidasvacio") = DBNull.Value
                newrowt("perdidascortocircuito") = DBNull.Value
                If Not dr("Titularidad").ToString = "" Then
                    If dr("Titularidad").ToString = "P" Then
                        newrowt("propiedad") = "1"
                    Else
                        newrowt("propiedad") = "0"
                    End If
                Else
                    newrowt("propiedad") = "1"
                End If

                ' State is not filtered here, so rows in state "A" get 0 and all others get 1.
                Select Case dr("Estado").ToString
                    Case "A" ' ALTAS
                        newrowt("Operacion") = 0
                    Case Else
                        newrowt("Operacion") = 1
                End Select

                If Not dr("FechaInstalacion") Is DBNull.Value Then
                    newrowt("año") = dr("FechaInstalacion").year
                End If

                DTt.Rows.Add(newrowt)
            Next

            Dim objWriter As New System.IO.StreamWriter(AppPath(True) & "\CIR8_2021_B3_" & Dis & "_" & Now.Year - 1 & ".txt", False) 'FALSE ES PARA QUE BORRE EL EXISTENTE

            ' The line layout is the same six fields as B21.
            For Each dr As DataRow In DTt.Rows
                objWriter.Write(IIf(Not dr("ct").ToString = "", dr("ct").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("maquina").ToString = "", dr("maquina").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("cini").ToString = "", dr("cini").ToString, "") & ";")
                If Not dr("potencia").ToString = "" Then
                    objWriter.Write(IIf(Not dr("potencia").ToString = "", Format(Double.Parse(dr("potencia")), "0.000"), "") & ";")
                Else
                    objWriter.Write(";")
                End If
                objWriter.Write(IIf(Not dr("año").ToString = "", dr("año").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("Operacion").ToString = "", dr("Operacion").ToString, "") & vbNewLine)
            Next

            objWriter.Close()

            MessageBox.Show("Formulario B3 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Exports one line per supply point billed in the previous year, as the A4 file. Supply points
    ''' are grouped by the first 20 characters of their CUPS.
    ''' </summary>
    Private Sub FormularioA4()
        Try

            Dim Dis As String = CodigoEmpR1(CodigoEmpresa)
            ' Two CUPS sharing their first 20 characters collapse into one group, represented by
            ' the greater full value. The year is concatenated as an integer, so a run in year N
            ' reads bills from year N-1.
            Dim sentizaje As String = "select max(cups) as Cups,left(CUPS,20)  from recibografico WHERE empresa = @empresa AND YEAR(fecha) = " & Now.Year - 1 & "" _
            & " group by left(cups,20)" _
            & " order by max(cups)"

            Dim sqlcom As New SqlCommand(sentizaje, db)
            sqlcom.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim DAm As New SqlDataAdapter(sqlcom)
            Dim DTm As New DataTable
            DAm.Fill(DTm)

            If DTm.Rows.Count = 0 Then
                MsgBox("Formulario A4 - No hay datos para procesar Fichero.", vbExclamation)
                Exit Sub
            End If


            ' A missing table makes the drop fail. That failure is swallowed before the CREATE
            ' runs.
            Dim sqlcmd As New SqlClient.SqlCommand("Drop table " & nombretabla4 & "", db)
            Try
                sqlcmd.ExecuteNonQuery()
            Catch

            End Try

            sqlcmd.CommandText = "CREATE TABLE " & nombretabla4 & " ( COD_DIS nvarchar(6), cups nvarchar(30), cini nvarchar(8), ct nvarchar(20),  tension nvarchar(12), tipo nvarchar(1), potencia float, año int)"
            sqlcmd.ExecuteNonQuery()

            Dim ssql As String = "Select * from " & nombretabla4 & ""

            Dim sqlcomt As New SqlCommand(ssql, db)
            Dim DAt As New SqlDataAdapter(sqlcomt)
            Dim DTt As New DataTable
            DAt.Fill(DTt)
            Dim Scb As New SqlCommandBuilder(DAt)
            For Each dr As DataRow In DTm.Rows
                ' The left joins keep billing rows with no subscriber or no centre. In those cases
                ' the cini and ct taken from Rows(0) can be null.
                Dim cadacu As String = "select distinct recibografico.cups , abonados.codabonado, centros.codcentro, centros.Potencia, centros.Tension, centros.TipoInstalacion, centros.codigocini from recibografico LEFT JOIN abonados ON recibografico.empresa = abonados.empresa AND recibografico.codabonado = abonados.codabonado " _
                        & "  left join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro " _
                        & " where recibografico.empresa=@empresa and left(recibografico.cups,20) = @cups AND YEAR(recibografico.fecha) = " & Now.Year - 1 & "  order by cups "
                Dim sqlba As New SqlCommand(cadacu, db)
                sqlba.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' A CUPS shorter than 20 characters is kept whole.
                sqlba.Parameters.Add("@cups", SqlDbType.NVarChar).Value = dr("CUPS").ToString.Substring(0, Math.Min(20, dr("CUPS").ToString.Length))
                Dim DA As New SqlDataAdapter(sqlba)
                Dim DT As New DataTable
                DA.Fill(DT)

                Dim newrowt As DataRow = DTt.NewRow
                ' COD_DIS and potencia are stored in the table but not written to the file.
                newrowt("COD_DIS") = Dis

                newrowt("cups") = dr("Cups")

                ' DT has at least one row for any non-NULL CUPS, because it uses the same company,
                ' prefix and year filter that produced this group; a NULL CUPS is left out. Rows(0)
                ' is the lowest CUPS, so the CINI and centre may come from a different CUPS than
                ' the one stored in the cups column.
                If DT.Rows.Count = 0 Then Continue For
                newrowt("cini") = DT.Rows(0)("CodigoCINI")
                newrowt("ct") = DT.Rows(0)("CodCentro")

                If Not DT.Rows(0)("potencia").ToString = "" Then
                    newrowt("potencia") = DT.Rows(0)("potencia")
                Else
                    newrowt("potencia") = DBNull.Value
                End If

                ' Checks whether the subscriber from Rows(0) has bills in the previous year; the
                ' rows serve only as an existence test. If CodAbonado is null, the parameter is
                ' null and matches nothing under standard NULL comparison, so the prefix query
                ' below runs instead.
                Dim sentizajee As New SqlCommand("select r.CUPS,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa " _
                                                 & " and r.tarifa = t.Codigo where r.empresa=@empresa And CodAbonado=@abonado And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)
                sentizajee.Parameters.Add("@abonado", SqlDbType.Int).Value = DT.Rows(0)("CodAbonado")
                sentizajee.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' A timeout of 0 lets the query run without a time limit.
                sentizajee.CommandTimeout = 0

                Dim DAe As New SqlDataAdapter(sentizajee)
                Dim DTe As New DataTable
                DAe.Fill(DTe)
                If DTe.Rows.Count = 0 Then
                    ' This fallback uses the same company, prefix and year filter that formed the
                    ' group, so it finds that group's bills. A group only skips here if it returns
                    ' nothing.
                    sentizajee = New SqlCommand("select r.CUPS,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa " _
                                                 & " and r.tarifa = t.Codigo where r.empresa=@empresa And left(CUPS,20)=@cups And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)
                    sentizajee.Parameters.Add("@cups", SqlDbType.NVarChar).Value = dr("CUPS").ToString.Substring(0, Math.Min(20, dr("CUPS").ToString.Length))
                    sentizajee.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    sentizajee.CommandTimeout = 0

                    Dim DAe1 As New SqlDataAdapter(sentizajee)
                    Dim DTe1 As New DataTable
                    DAe1.Fill(DTe1)
                    If DTe1.Rows.Count = 0 Then
                        Continue For
                    End If
                Else

                End If

                ' Joins bills to FacturaPeaje on year, month, subscriber and invoice number. A
                ' group is written only if at least one such toll invoice exists; otherwise it
                ' gets no line.
                Dim sentizajef As New SqlCommand("select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa " _
                                                 & " and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura" _
                                                 & " where f.empresa=@empresa and left(CUPS,20) = @cups and year(fecha) = " & Now.Year - 1 & " order by Mes desc", db)
                sentizajef.Parameters.Add("@cups", SqlDbType.NVarChar).Value = dr("CUPS").ToString.Substring(0, Math.Min(20, dr("CUPS").ToString.Length))
                sentizajef.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                sentizajef.CommandTimeout = 0

                Dim DAf As New SqlDataAdapter(sentizajef)
                Dim DTf As New DataTable
                DAf.Fill(DTf)
                If DTf.Rows.Count = 0 Then
                Else
                    ' año is set to the reporting year, not an installation year, and the row is
                    ' added only at this point.
                    newrowt("año") = Now.Year - 1
                    DTt.Rows.Add(newrowt)
                End If
            Next


            Dim objWriter As New System.IO.StreamWriter(AppPath(True) & "\CIR8_2021_A4_" & Dis & "_" & Now.Year - 1 & ".txt", False) 'FALSE ES PARA QUE BORRE EL EXISTENTE

            ' Each line is cups;cini;ct, where cups is the group's greatest full CUPS.
            For Each dr As DataRow In DTt.Rows
                objWriter.Write(IIf(Not dr("cups").ToString = "", dr("cups").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("cini").ToString = "", dr("cini").ToString, "") & ";")
                objWriter.Write(IIf(Not dr("ct").ToString = "", dr("ct").ToString, "") & vbNewLine)
            Next

            ' Closing flushes the written lines to disk before the success message.
            objWriter.Close()

            MessageBox.Show("Formulario A4 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


End Class
