Imports System.Data.SqlClient

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the reading for period año/mes of ClienteTraspaso from a new meter's closing rows
    ''' (TCONTRATOS, ordered by tariff, one row per band) on a new tariff: the previous period's
    ''' Actual values become Anterior band by band, and row n of dtLecturas gives band n+1's Actual
    ''' (ACTIVAABS, EXCESOS as exported energy, REACTIVA1ABS, and MAXIMA in W when Maximetro).
    ''' Like its siblings it returns True only when no previous-period reading exists, and False
    ''' when the reading is saved, skipped because it exists and overwriting is off, or failed.
    ''' The last four arguments (always True, the toll tariff, the meter serial and the remote
    ''' reading type at the only call) are not needed to build the reading.
    ''' </summary>
    Function TraspasoLecturasCNuevoTNueva(ByVal dtLecturas As DataTable, ByVal fechaLectura As Date, ByVal año As Integer, ByVal mes As Integer,
                                          ByVal ClienteTraspaso As String, ByVal TipoContrato As Integer, ByVal periodos As Integer,
                                          ByVal Reactiva As Boolean, ByVal Maximetro As Boolean, ByVal MesBimes As Integer, ByVal NuevaTarifa As Boolean,
                                          ByVal TarifaActual As String, ByVal NumSerie As String, ByVal TipoTelelectura As Object) As Boolean
        ' Every database step runs inside this Try. A failed query, a bad cast or a failed save is
        ' shown to the user, and control then falls through to return False.
        Try
            ' The day is subtracted before the time is cut off, so with the option ticked the
            ' stored day is the one before the closing. After .Date the time is midnight, which is
            ' what HoraLectura then shows.
            If chkFechaCierreMenos1.Checked Then fechaLectura = fechaLectura.AddDays(-1)
            fechaLectura = fechaLectura.Date

            ' The previous period is the current one minus one. January wraps to 12 when MesBimes
            ' is 1 and to 6 otherwise, and moves to the year before. For example, mes 1, año N and
            ' MesBimes 2 give bimA 6 and añoA N - 1, while mes 4 gives bimA 3.
            Dim añoA As Integer = año, bimA As Integer = mes - 1
            If bimA = 0 Then
                bimA = If(MesBimes = 1, 12, 6)
                añoA -= 1
            End If

            ' The shared connection is opened only when it is closed, and it is left open. Because
            ' it is already open, the adapters below leave it open after filling.
            If db.State <> ConnectionState.Open Then db.Open()
            Dim cmdAnt As New SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABONADO=@CODABONADO", db)
            cmdAnt.CommandTimeout = 0
            cmdAnt.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdAnt.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoA
            cmdAnt.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = bimA
            ' ClienteTraspaso is a String bound to an Int parameter, so it must hold a number. A
            ' non-numeric code makes the query fail, and the error ends in the Catch.
            cmdAnt.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim dtAnt As New DataTable
            Dim daAnt As New SqlDataAdapter(cmdAnt)
            daAnt.Fill(dtAnt)
            ' Without a previous-period row there are no opening values, so the current period is
            ' neither read nor written.
            If dtAnt.Rows.Count = 0 Then Return True

            Dim cmdLect As New SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABONADO=@CODABONADO", db)
            cmdLect.CommandTimeout = 0
            cmdLect.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdLect.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
            cmdLect.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
            cmdLect.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim daLect As New SqlDataAdapter(cmdLect)
            Dim dt1 As New DataTable
            daLect.Fill(dt1)
            ' An empty result gets a new row with its key columns, and the adapter Update inserts
            ' it later. When a row exists and the overwrite choice is index 1, nothing is changed.
            ' Any other choice overwrites the stored row in place.
            If dt1.Rows.Count = 0 Then
                Dim nueva As DataRow = dt1.NewRow
                nueva("Empresa") = CodigoEmpresa
                nueva("AñoLectura") = año
                nueva("BimLectura") = mes
                nueva("CodAbonado") = ClienteTraspaso
                dt1.Rows.Add(nueva)
            ElseIf cmbOverwrite.SelectedIndex = 1 Then  'NO sobreescribir
                Return False
            End If

            ' Only the first row of each result is used, so l is either the row just added or the
            ' stored one.
            Dim l As DataRow = dt1.Rows(0), ant As DataRow = dtAnt.Rows(0)
            l("OrigenTG") = "S"
            l("FechaLecturaAnt") = ant("FechaLectura")
            ' FechaLectura and HoraLectura are written as strings in the current culture's short
            ' date and time patterns, so storing them depends on that culture.
            l("FechaLectura") = fechaLectura.ToShortDateString
            l("HoraLectura") = fechaLectura.ToShortTimeString

            ' The defaults of multiplier 1 and 10 register digits stay in force when ABONADOS
            ' returns no row, more than one row, or null in a column.
            Dim constante1 As Integer = 1, ncc_acti As Integer = 10, constante2 As Integer = 1, n_cc_reac As Integer = 10
            Dim cmdAbo As New SqlCommand("SELECT EMPPEAJE, ncc_acti, n_cc_reac, CTEACTI, CTE_REAC FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
            cmdAbo.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdAbo.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim dtAbo As New DataTable
            Dim daAbo As New SqlDataAdapter(cmdAbo)
            daAbo.Fill(dtAbo)
            If dtAbo.Rows.Count = 1 Then
                l("Comercializadora") = dtAbo.Rows(0)("EmpPeaje")
                If dtAbo.Rows(0)("CTEACTI") IsNot DBNull.Value Then constante1 = dtAbo.Rows(0)("CTEACTI")
                If dtAbo.Rows(0)("CTE_REAC") IsNot DBNull.Value Then constante2 = dtAbo.Rows(0)("CTE_REAC")
                If dtAbo.Rows(0)("NCC_ACTI") IsNot DBNull.Value Then ncc_acti = dtAbo.Rows(0)("NCC_ACTI")
                If dtAbo.Rows(0)("N_CC_REAC") IsNot DBNull.Value Then n_cc_reac = dtAbo.Rows(0)("N_CC_REAC")
            End If

            ' All six bands are always written. Bands past the last row of dtLecturas get 0 as
            ' their Actual values; with three rows, for example, P4 to P6 get 0.
            For i As Integer = 1 To 6
                Dim fila As DataRow = If(i <= dtLecturas.Rows.Count, dtLecturas.Rows(i - 1), Nothing)
                ' A null previous reading becomes 0, so ConsumoRegistro, which takes Doubles,
                ' always receives a number.
                l("P" & i & "ActivaAnterior") = If(IsDBNull(ant("P" & i & "ActivaActual")), 0, ant("P" & i & "ActivaActual"))
                l("P" & i & "SalidaAnterior") = If(IsDBNull(ant("P" & i & "SalidaActual")), 0, ant("P" & i & "SalidaActual"))
                l("P" & i & "ActivaActual") = If(fila Is Nothing OrElse IsDBNull(fila("ACTIVAABS")), 0, fila("ACTIVAABS"))
                l("P" & i & "SalidaActual") = If(fila Is Nothing OrElse IsDBNull(fila("EXCESOS")), 0, fila("EXCESOS"))
                ' Exported energy uses the active register digits and multiplier, not the reactive
                ' ones. For example, Anterior 1200, Actual 1500 and constante1 2 give 600.
                l("P" & i & "ActivaConsumo") = ConsumoRegistro(l("P" & i & "ActivaAnterior"), l("P" & i & "ActivaActual"), ncc_acti) * constante1
                l("P" & i & "SalidaConsumo") = ConsumoRegistro(l("P" & i & "SalidaAnterior"), l("P" & i & "SalidaActual"), ncc_acti) * constante1
                l("ExcedenteP" & i) = l("P" & i & "SalidaConsumo")
                ' With Reactiva off, the reactive readings stay as they were (stored values, or
                ' null on a new row), and only the reactive consumption is set to 0.
                If Reactiva Then
                    l("P" & i & "ReactivaAnterior") = If(IsDBNull(ant("P" & i & "ReactivaActual")), 0, ant("P" & i & "ReactivaActual"))
                    l("P" & i & "ReactivaActual") = If(fila Is Nothing OrElse IsDBNull(fila("REACTIVA1ABS")), 0, fila("REACTIVA1ABS"))
                    l("P" & i & "ReactivaConsumo") = ConsumoRegistro(l("P" & i & "ReactivaAnterior"), l("P" & i & "ReactivaActual"), n_cc_reac) * constante2
                Else
                    l("P" & i & "ReactivaConsumo") = 0
                End If
                ' The band's maximum is 0 when Maximetro is off, when the band has no row, or when
                ' MAXIMA is null. Otherwise, for example, 15432 becomes 15.432.
                If Maximetro AndAlso fila IsNot Nothing AndAlso Not IsDBNull(fila("MAXIMA")) Then
                    l("P" & i & "Maximetro") = RoundSys(CDbl(fila("MAXIMA")) / 1000, 3)
                Else
                    l("P" & i & "Maximetro") = 0
                End If
            Next

            ' The builder derives the INSERT and UPDATE commands from cmdLect's SELECT *, which
            ' needs a primary key on LECTURAS. Update then inserts the added row or updates the
            ' changed one.
            Dim cb As New SqlCommandBuilder(daLect)
            daLect.UpdateCommand = cb.GetUpdateCommand()
            daLect.InsertCommand = cb.GetInsertCommand()
            daLect.Update(dt1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        ' This line is reached both after a successful save and after a caught exception, so False
        ' alone does not tell the caller which one happened.
        Return False
    End Function

    ''' <summary>
    ''' Register difference, taking a lower Actual as a rollover past the register's digits.
    ''' </summary>
    Private Shared Function ConsumoRegistro(ByVal anterior As Double, ByVal actual As Double, ByVal digitos As Integer) As Double
        ' Equal readings give 0.
        If actual >= anterior Then Return actual - anterior
        ' For example, digitos 4, anterior 9950 and actual 30 give (10000 - 9950) + 30 = 80.
        Return (10 ^ digitos - anterior) + actual
    End Function

End Class
