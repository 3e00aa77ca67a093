' Exports the current company's centres to a semicolon-separated text file, one line per centre.
' FormularioB2 reads Centros joined to province and city INE codes and recreates a work table
' named by nombretablaB2. That table only supplies the column schema of an in-memory DataTable.
' Each source row is mapped into a new row of that DataTable, with defaults in place of nulls, and
' the mapped rows are then written to a file under Datos.AppPath(True). The method also sets
' estado to 0 on the company's centres in Centros before mapping. Any exception ends the run with
' its message in a box.
Imports System.IO

Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

#Region "/* FICHERO FORMULARIO B2 - CENTROS */"
    ''' <summary>
    ''' The whole export runs inside one Try. A database, parsing or file error stops it at the
    ''' first failure and shows the exception text, so the success message appears only when every
    ''' step has finished.
    ''' </summary>
    Private Sub FormularioB2()
        Try
            ' empresar1 is used only to build the output file name.
            Dim empresar1 As String = Me.CodigoEmpR1(Datos.CodigoEmpresa)
            Dim var As String

            ' The LEFT JOINs keep centres that have no matching province or city. For those,
            ' CiudadINE and CodigoProvinciaINE come back as DBNull, whose ToString is empty, so
            ' the municipio and provincia steps below leave those columns unset. Both joins also
            ' match on the company.
            var = "Select Centros.*, Ciudades.CodigoINE As CiudadINE, Tablaprovincias.CodigoINE As CodigoProvinciaINE " & " FROM Centros " & " LEFT JOIN Tablaprovincias On Centros.ProvinciaINE = Tablaprovincias.[prov-cod] And Centros.Empresa = Tablaprovincias.[prov-emp] " & " LEFT JOIN Ciudades On Centros.Empresa = Ciudades.empresa And Centros.MunicipioINE = Ciudades.codigo " & " where Centros.Empresa=@empresa"
            Dim cmd1 As New SqlClient.SqlCommand(var, Datos.db)
            cmd1.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
            Dim da1 As New SqlClient.SqlDataAdapter(cmd1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            ' When the company has no centres, the method warns and returns before the work table
            ' is dropped, so any table from an earlier run stays as it was.
            If dt1.Rows.Count = 0 Then
                MsgBox("Formulario B2 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The DROP fails when the table does not exist yet, and the empty Catch swallows that
            ' so the CREATE can follow. cmdt is reused for the CREATE and the UPDATE.
            Dim cmdt As New SqlClient.SqlCommand("Drop table " & nombretablaB2 & "", Datos.db)
            Try
                cmdt.ExecuteNonQuery()
            Catch
            End Try

            ' These column names must match the names that row2 is indexed by below and the names
            ' read back when writing. DataRow lookup by name ignores case, so "nudobaja" finds
            ' NudoBaja and "FechaBaja" finds FEchaBaja.
            cmdt.CommandText = "CREATE TABLE " & nombretablaB2 & " (nudo nvarchar(22), " _
                    & "ct nvarchar(22), " _
                    & "cini nvarchar(8)," _
                    & "x float, " _
                    & "y float," _
                    & "z float, " _
                    & "municipio nvarchar(5), " _
                    & " provincia nvarchar(2), " _
                    & "tension nvarchar(12), " _
                    & "tipo nvarchar(1), " _
                    & "potencia float, " _
                    & "energia float, " _
                    & "picoActiva float, " _
                    & "picoReactiva float, " _
                    & "salidasUtilizadas int, " _
                    & "salidasMaximas int, " _
                    & " COD_DIS nvarchar(6), " _
                    & "porcentaje float, " _
                    & "perteneceCompañia nvarchar(1), " _
                    & "año int, " _
                    & "maquinas int," _
                    & "Nombre nvarchar(200)," _
                    & "CodigoCCUU nvarchar(6)," _
                    & "NudoBaja nvarchar(22)," _
                    & "TensionExplotacion nvarchar(12)," _
                    & "CCAA nvarchar(2)," _
                    & "Calidad nvarchar(2)," _
                    & "Estado int," _
                    & "Modelo nvarchar(1)," _
                    & "PuntoFrontera int," _
                    & "FechaAps nvarchar(10)," _
                    & "FEchaBaja nvarchar(10)," _
                    & "CausaBaja int," _
                    & "FechaInversionParcial nvarchar(10)," _
                    & "TipoInversion int," _
                    & "ImporteTramites float," _
                    & "ImporteConstruccion float," _
                    & "ImporteTrabajosInmov float," _
                    & "ImporteSubvencionesEuropeas float," _
                    & "ImporteSubvencionesNacionales float," _
                    & "ImporteSubvencionesPRTR float," _
                    & "ImporteValorAuditado float," _
                    & "PorcentajeTerceros float," _
                    & "CuentaContable nvarchar(20))"
            cmdt.ExecuteNonQuery()

            ' This resets estado on every centre of the company in Centros. dt1 was filled before
            ' this UPDATE, so the Estado mapped below still holds the values read earlier.
            cmdt.CommandText = "update centros set estado=0 where empresa=@empresa"
            cmdt.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
            cmdt.ExecuteNonQuery()

            ' Filling from the freshly created, empty table returns no rows but gives dtw1 every
            ' column with its type, so NewRow produces rows with all the fields the writer
            ' expects.
            Dim cmdw1 As New SqlClient.SqlCommand("Select * from " & nombretablaB2 & "", Datos.db)
            Dim daw1 As New SqlClient.SqlDataAdapter(cmdw1)
            Dim dtw1 As New DataTable
            daw1.Fill(dtw1)
            Dim com As New SqlClient.SqlCommandBuilder(daw1)

            For Each row1 As DataRow In dt1.Rows
                Dim row2 As DataRow = dtw1.NewRow()

                ' When Nudo is DBNull, the centre code stands in for it. For example, a null Nudo
                ' with CodCentro "CT01" gives nudo "CT01".
                If row1("Nudo") Is DBNull.Value Then
                    row2("nudo") = row1("CodCentro")
                Else
                    row2("nudo") = row1("Nudo")
                End If

                row2("nudobaja") = row1("NudoBaja").ToString
                row2("ct") = row1("CodCentro")
                row2("Nombre") = row1("NomCentro").ToString
                row2("CodigoCCUU") = row1("CodigoCCUU").ToString
                ' cini and the coordinates are copied as they are. A null stays DBNull and reaches
                ' the writer as an empty string, which takes the "0,000" branch there.
                row2("cini") = row1("CodigoCINI")
                row2("x") = row1("Longitud")
                row2("y") = row1("Latitud")
                row2("z") = row1("Altitud")

                ' A 5-character CiudadINE is passed whole to getMunicipioINE. A 6-character one is
                ' cut to its first five characters, for example "280796" becomes "28079". Any
                ' other length leaves municipio null, which is written as an empty field.
                If row1("CiudadINE").ToString.Length = 5 Then
                    row2("municipio") = Me.getMunicipioINE(row1("CiudadINE").ToString)
                ElseIf row1("CiudadINE").ToString.Length = 6 Then
                    row2("municipio") = Me.getMunicipioINE(row1("CiudadINE").ToString.Substring(0, 5))
                End If

                ' Only the first two characters are kept. A shorter or missing code leaves
                ' provincia null.
                If row1("CodigoProvinciaINE").ToString.Length >= 2 Then
                    row2("provincia") = row1("CodigoProvinciaINE").ToString.Substring(0, 2)
                End If

                ' An empty source value becomes DBNull, so the writer outputs "0,000" for it. IIf
                ' evaluates both branches, but neither branch can fail here.
                row2("tension") = IIf(row1("TensionLadoAlta").ToString <> "", row1("TensionLadoAlta"), DBNull.Value)
                row2("tensionExplotacion") = IIf(row1("TensionExplotacion").ToString <> "", row1("TensionExplotacion"), DBNull.Value)
                row2("tipo") = row1("TipoInstalacion").ToString

                ' The installed power is preferred, and Potencia is used only when
                ' PotenciaInstalada is null.
                If row1("PotenciaInstalada") Is DBNull.Value Then
                    row2("potencia") = row1("Potencia")
                Else
                    row2("potencia") = row1("PotenciaInstalada")
                End If

                row2("CCAA") = row1("CCAA").ToString
                ' Every row gets the same zonaCalidad, Modelo "I" and PuntoFrontera 0.
                row2("Calidad") = zonaCalidad
                row2("Estado") = row1("Estado").ToString
                row2("Modelo") = "I"
                row2("PuntoFrontera") = 0

                ' The date's ToString is cut to its first 10 characters, for example "15/03/2023
                ' 0:00:00" becomes "15/03/2023" in a day-first culture. A value approved in the
                ' year before the current one overrides Estado with 1: run in 2024, an approval in
                ' 2023 gives 1.
                If Not IsDBNull(row1("FechaAprobacion")) Then
                    row2("Fechaaps") = row1("FechaAprobacion").ToString.Substring(0, 10)
                    If row1("FechaAprobacion").year = Now.Year - 1 Then
                        row2("Estado") = 1
                    End If
                Else
                    row2("Fechaaps") = ""
                End If

                If Not IsDBNull(row1("FechaBaja")) Then
                    row2("FechaBaja") = row1("FechaBaja").ToString.Substring(0, 10)
                Else
                    row2("FechaBaja") = ""
                End If

                ' Only "1" or "2" is kept. Any other value, and null, is written as 0.
                If Not IsDBNull(row1("CausaBaja")) Then
                    If row1("CausaBaja").ToString = "1" Or row1("CausaBaja").ToString = "2" Then
                        row2("CausaBaja") = row1("CausaBaja").ToString
                    Else
                        row2("CausaBaja") = 0
                    End If
                Else
                    row2("CausaBaja") = 0
                End If

                If Not IsDBNull(row1("FechaInversionParcial")) Then
                    row2("FechaInversionParcial") = row1("FechaInversionParcial").ToString.Substring(0, 10)
                Else
                    row2("FechaInversionParcial") = ""
                End If

                ' The text value is stored in an int column, and the DataRow converts it. A null
                ' gives 0.
                If Not IsDBNull(row1("TipoInversion")) Then
                    row2("TipoInversion") = row1("TipoInversion").ToString
                Else
                    row2("TipoInversion") = 0
                End If

                ' Each null amount becomes 0, so the writer always has a number to format for
                ' these fields.
                If Not IsDBNull(row1("ImporteTramites")) Then
                    row2("ImporteTramites") = row1("ImporteTramites")
                Else
                    row2("ImporteTramites") = 0
                End If

                If Not IsDBNull(row1("ImporteConstruccion")) Then
                    row2("ImporteConstruccion") = row1("ImporteConstruccion")
                Else
                    row2("ImporteConstruccion") = 0
                End If

                If Not IsDBNull(row1("ImporteTrabajosInmov")) Then
                    row2("ImporteTrabajosInmov") = row1("ImporteTrabajosInmov")
                Else
                    row2("ImporteTrabajosInmov") = 0
                End If

                If Not IsDBNull(row1("ImporteSubvencionesEuropeas")) Then
                    row2("ImporteSubvencionesEuropeas") = row1("ImporteSubvencionesEuropeas")
                Else
                    row2("ImporteSubvencionesEuropeas") = 0
                End If

                If Not IsDBNull(row1("ImporteSubvencionesNacionales")) Then
                    row2("ImporteSubvencionesNacionales") = row1("ImporteSubvencionesNacionales")
                Else
                    row2("ImporteSubvencionesNacionales") = 0
                End If

                If Not IsDBNull(row1("ImporteSubvencionesPRTR")) Then
                    row2("ImporteSubvencionesPRTR") = row1("ImporteSubvencionesPRTR")
                Else
                    row2("ImporteSubvencionesPRTR") = 0
                End If

                If Not IsDBNull(row1("ImporteValorAuditado")) Then
                    row2("ImporteValorAuditado") = row1("ImporteValorAuditado")
                Else
                    row2("ImporteValorAuditado") = 0
                End If

                If Not IsDBNull(row1("PorcentajeTerceros")) Then
                    row2("PorcentajeTerceros") = row1("PorcentajeTerceros")
                Else
                    row2("PorcentajeTerceros") = 0
                End If

                ' A null account becomes an empty string, which is written as an empty field.
                If Not IsDBNull(row1("CuentaContable")) Then
                    row2("CuentaContable") = row1("CuentaContable")
                Else
                    row2("CuentaContable") = ""
                End If

                dtw1.Rows.Add(row2)
            Next

            Dim objStreamWriter As StreamWriter
            ' The name carries empresar1 and the previous year, so a run in 2024 with empresar1
            ' "X" writes CIR8_2021_B2_X_2023.txt. Passing False overwrites an existing file.
            objStreamWriter = New StreamWriter(Datos.AppPath(True) & "\CIR8_2021_B2_" & empresar1 & "_" & Now.Year - 1 & ".txt", False)

            ' Finally closes the writer even when a row throws, releasing a partial file before
            ' the outer Catch reports the error.
            Try
            ' The write order fixes the line layout. It is six code and name fields, then
            ' high-side voltage, operating voltage and power, then x, y, z, then seven location
            ' and status fields, five date and cause fields, eight amounts, the account, and two
            ' empty trailing fields.
            For Each row1 As DataRow In dtw1.Rows
                ' Centros
                objStreamWriter.Write(IIf(row1("ct").ToString <> "", row1("ct").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("cini").ToString <> "", row1("cini").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("Nombre").ToString <> "", row1("Nombre").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("CodigoCCUU").ToString <> "", row1("CodigoCCUU").ToString, "") & ";")

                objStreamWriter.Write(IIf(row1("nudo").ToString <> "", row1("nudo").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("nudobaja").ToString <> "", row1("nudobaja").ToString, "") & ";")

                ' An empty value is written as the literal "0,000". Otherwise Double.Parse and
                ' Format "0.000" use the current culture's decimal separator, so 20 becomes
                ' "20,000" under a comma culture and "20.000" under a point culture.
                If row1("tension").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("tension").ToString <> "", Format(Double.Parse(row1("tension")), "0.000"), "") & ";")
                Else
                    objStreamWriter.Write("0,000" & ";")
                End If

                If row1("tensionexplotacion").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("tensionexplotacion").ToString <> "", Format(Double.Parse(row1("tensionexplotacion")), "0.000"), "") & ";")
                Else
                    objStreamWriter.Write("0,000" & ";")
                End If

                If row1("potencia").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("potencia").ToString <> "", Format(Double.Parse(row1("potencia")), "0.000"), "") & ";")
                Else
                    objStreamWriter.Write("0,000" & ";")
                End If

                If row1("x").ToString <> "" Then
                    ' The coordinate is rounded to three decimals by Datos.RoundSys and then
                    ' padded to three places. The IIf condition is already true whenever the outer
                    ' check passes, so the empty branch is not taken.
                    objStreamWriter.Write(IIf(row1("x").ToString <> "" Or row1("x") = 0, Format(Datos.RoundSys(row1("x"), 3), "0.000"), "") & ";")
                Else
                    objStreamWriter.Write("0,000" & ";")
                End If

                If row1("y").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("y").ToString <> "" Or row1("y") = 0, Format(Datos.RoundSys(row1("y"), 3), "0.000"), "") & ";")
                Else
                    objStreamWriter.Write("0,000" & ";")
                End If

                If row1("z").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("z").ToString <> "" Or row1("z") = 0, Format(Datos.RoundSys(row1("z"), 3), "0.000"), "") & ";")
                Else
                    objStreamWriter.Write("0,000" & ";")
                End If

                ' A municipio or provincia left null by the length checks is written as an empty
                ' field between its semicolons.
                objStreamWriter.Write(IIf(row1("municipio").ToString <> "", row1("municipio").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("provincia").ToString <> "", row1("provincia").ToString, "") & ";")

                objStreamWriter.Write(IIf(row1("CCAA").ToString <> "", row1("CCAA").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("calidad").ToString <> "", row1("calidad").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("Estado").ToString <> "", row1("Estado").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("Modelo").ToString <> "", row1("Modelo").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("PuntoFrontera").ToString <> "", row1("PuntoFrontera").ToString, "") & ";")

                ' The dates are written as the 10-character strings stored during mapping, or as
                ' empty. CausaBaja is always 0, 1 or 2.
                objStreamWriter.Write(IIf(row1("FechaAps").ToString <> "", row1("FechaAps").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("CausaBaja").ToString <> "", row1("CausaBaja").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("FechaBaja").ToString <> "", row1("FechaBaja").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("FechaInversionParcial").ToString <> "", row1("FechaInversionParcial").ToString, "") & ";")
                objStreamWriter.Write(IIf(row1("TipoInversion").ToString <> "", row1("TipoInversion").ToString, "") & ";")

                ' Since nulls were mapped to 0, these fields always take the Format branch.
                ' Amounts get two decimals with no grouping, for example 1234.5 becomes "1234,50"
                ' under a comma culture.
                If row1("ImporteTramites").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteTramites").ToString <> "", Format(Double.Parse(row1("ImporteTramites")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                If row1("ImporteConstruccion").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteConstruccion").ToString <> "", Format(Double.Parse(row1("ImporteConstruccion")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                If row1("ImporteTrabajosInmov").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteTrabajosInmov").ToString <> "", Format(Double.Parse(row1("ImporteTrabajosInmov")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                If row1("ImporteSubvencionesEuropeas").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteSubvencionesEuropeas").ToString <> "", Format(Double.Parse(row1("ImporteSubvencionesEuropeas")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                If row1("ImporteSubvencionesNacionales").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteSubvencionesNacionales").ToString <> "", Format(Double.Parse(row1("ImporteSubvencionesNacionales")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                If row1("ImporteSubvencionesPRTR").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteSubvencionesPRTR").ToString <> "", Format(Double.Parse(row1("ImporteSubvencionesPRTR")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                If row1("ImporteVAlorAuditado").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("ImporteValorAuditado").ToString <> "", Format(Double.Parse(row1("ImporteValorAuditado")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                ' PorcentajeTerceros is formatted like the amounts, with two decimals, so 12.345
                ' is written as "12,35" under a comma culture.
                If row1("PorcentajeTerceros").ToString <> "" Then
                    objStreamWriter.Write(IIf(row1("PorcentajeTerceros").ToString <> "", Format(Double.Parse(row1("PorcentajeTerceros")), "0.00"), "") & ";")
                Else
                    objStreamWriter.Write("0,00" & ";")
                End If

                objStreamWriter.Write(IIf(row1("CuentaContable").ToString <> "", row1("CuentaContable").ToString, "") & ";")
                ' Two extra separators add two empty fields at the end of each line, and CRLF ends
                ' the line.
                objStreamWriter.Write(";")
                objStreamWriter.Write(";")
                objStreamWriter.Write(vbCrLf)
            Next
            Finally
                objStreamWriter.Close()
            End Try

            ' This is reached only after every row has been written and the file has been closed.
            MessageBox.Show("Formulario B2 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Errors from Substring, Double.Parse, the CREATE TABLE or file access all land here.
            ' A file that was started may be left holding only part of the rows.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
#End Region

End Class
