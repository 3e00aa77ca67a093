' Helper routines for the form that share its db connection and CodigoEmpresa. TraspasoRecibosCaja
' copies the first row of dtRec into the matching RecibosCaja record and settles its situation
' code. MesesPeriodo and BuscarComision read single values from Periodos and agenciasbancpropias,
' each with a fallback. ProceLog writes an audit row, and comprobarFichero rewrites a file in
' place.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ClosedXML.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Partial Public Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the RecibosCaja row for this company, receipt and client. It inserts a copy of
    ''' dtRec's first row when none exists, and overwrites the existing row only when
    ''' ModificarRecibosExistentes is True.
    ''' </summary>
    Public Sub TraspasoRecibosCaja(ByVal Recibo As Long, ByVal Cliente As Long, ByVal i As Long, ByVal Interno As Long, ByVal ModificarRecibosExistentes As Boolean)
        ' Any error shows its message and execution continues at the next statement, so later
        ' steps can run on partial data; an error while copying columns ends the routine.
        On Error GoTo L0
        Dim cBusqueda As New SqlCommand("", db)
        Dim dtR As DataTable, adR As SqlDataAdapter, cbR As SqlCommandBuilder
        Dim nRow As DataRow, NuevoRegistro As Boolean, Copiando As Boolean
        cBusqueda.CommandText = "Select * from RecibosCaja where codigo_empresa=" & CodigoEmpresa & " and numero_recibo=" & Recibo & " and Codigo_Cliente=" & Cliente
        adR = New SqlDataAdapter(cBusqueda)
        ' The builder derives the INSERT and UPDATE commands that adR.Update uses from the Select
        ' * query.
        cbR = New SqlCommandBuilder(adR)
        dtR = New DataTable
        adR.Fill(dtR)
        ' Set before the copy, so the saved row also carries "S". It is set even when an existing
        ' record is left untouched.
        dtRec.Rows(0)("TraspasoCaja") = "S"
        If dtR.Rows.Count = 0 Or ModificarRecibosExistentes Then
            If dtR.Rows.Count = 0 Then
                NuevoRegistro = True
                nRow = dtR.NewRow
            Else
                nRow = dtR.Rows(0)
                NuevoRegistro = False
            End If
            Copiando = True
            ' Columns are copied by position, so dtRec's column order must match RecibosCaja's. An
            ' out-of-range column raises an error while Copiando is True.
            For j = 0 To dtRec.Columns.Count - 1
                nRow(j) = dtRec.Rows(0)(j)
            Next
            Copiando = False
            If IsDBNull(nRow("Importe")) Then nRow("Importe") = 0
            If IsDBNull(nRow("ImporteParcial")) Then nRow("ImporteParcial") = 0

            ' A new record always ends as PE, because the branch below leaves PE unchanged.
            If NuevoRegistro Then
                nRow("situacion_efecto") = "PE"
            End If

            ' Existing rows are remapped as follows: null becomes PE, and RE becomes PA. IM
            ' becomes PA when an open Impagados entry exists and PE otherwise. Any other code is
            ' kept.
            If IsDBNull(nRow("Situacion_Efecto")) Then
                nRow("Situacion_Efecto") = "PE"
            Else
                If nRow("Situacion_Efecto") = "IM" Then
                    Dim adaux As SqlDataAdapter
                    ' isnull maps a null Estado_Impagado to '', so such rows never match P, CA or
                    ' RE.
                    Dim cAux As New SqlCommand(("Select Estado_Impagado from Impagados where codigo_empresa=" & CodigoEmpresa & " and Numero_Recibo=@recibo and Codigo_Cliente=@cliente " & " and (isnull(Impagados.Estado_Impagado,'')='P' or isnull(Impagados.Estado_Impagado,'')='CA' or isnull(Impagados.Estado_Impagado,'')='RE')"), db)
                    cAux.Parameters.AddWithValue("@recibo", nRow("Numero_Recibo"))
                    cAux.Parameters.AddWithValue("@cliente", nRow("Codigo_Cliente"))
                    adaux = New SqlDataAdapter(cAux)
                    dtAux = New DataTable
                    adaux.Fill(dtAux)
                    If dtAux.Rows.Count <> 0 Then
                        nRow("Situacion_Efecto") = "PA"
                    Else
                        nRow("Situacion_Efecto") = "PE"
                    End If
                Else
                    If nRow("situacion_efecto") = "RE" Then
                        nRow("Situacion_Efecto") = "PA"
                    End If
                End If
            End If
            ' A new row must join dtR before Update so that it is sent as an INSERT.
            If NuevoRegistro Then dtR.Rows.Add(nRow)
            adR.Update(dtR)
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
        If Copiando Then Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns meses from the first Periodos row for this company and type. If no row is found,
    ''' meses is null, or an error occurs, the result stays 2.
    ''' </summary>
    Function MesesPeriodo(ByVal Periodo As String) As Integer
        On Error GoTo L0
        MesesPeriodo = 2
        Dim datos As New DataTable
        Dim cmdtemp As New SqlCommand, adp As SqlDataAdapter
        cmdtemp = New SqlCommand
        cmdtemp.Connection = db
        cmdtemp.CommandText = "select * from Periodos where empresa=" & CodigoEmpresa & " and tipo=@tipo"
        cmdtemp.Parameters.AddWithValue("@tipo", If(Periodo, ""))
        adp = New SqlDataAdapter(cmdtemp)
        adp.Fill(datos)
        If datos.Rows.Count <> 0 Then
            If Not IsDBNull(datos.Rows(0).Item("meses")) Then
                MesesPeriodo = CInt(datos.Rows(0).Item("meses"))
            End If
        End If
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    Private Function BuscarComision(ByVal Banco As Integer, ByVal Entidad As Integer) As Double
        Dim dt As New DataTable, dta As SqlDataAdapter
        Dim ccomi As New SqlCommand
        ccomi.Connection = db
        ccomi.CommandText = "select * from agenciasbancpropias where empresa=" & CodigoEmpresa & " and [ent-ban]=" & Banco & " and agencia=" & Entidad & ""
        dta = New SqlDataAdapter(ccomi)
        dta.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If Not IsDBNull(dt.Rows(0).Item("ComisionDevoluciones")) Then
                ' Rounds through a two-decimal format string, so 12.3456 becomes 12.35. Errors are
                ' not caught here and reach the caller.
                Return CDbl(Format(dt.Rows(0).Item("ComisionDevoluciones"), "###,##0.00"))
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    Public Sub ProceLog(ByVal numProceso As Integer, Optional ByVal doc As String = "0", Optional ByVal Cli As Long = 0, Optional ByVal ant As Double = 0, Optional ByVal nue As Double = 0)
        Try
            ' Values are positional. The date is stored as dd/MM/yyyy text and the time as a
            ' HHmmss number, so 09:05:07 becomes 90507. Amounts have commas replaced by dots, so
            ' 12,5 is sent as 12.5.
            Dim cm As New SqlCommand("INSERT INTO LOGSISTEMA VALUES (" & Trim(CodigoEmpresa) & "," & Trim(CodigoUsuario) & ",'" & Format(Now(), "dd/MM/yyyy") & "'," & Format(Now(), "HHmmss") & "," & numProceso & ",'P',@doc," & Replace(ant, ",", ".") & "," & Replace(nue, ",", ".") & "," & Cli & ")", db)
            cm.Parameters.AddWithValue("@doc", If(doc, ""))
            cm.ExecuteNonQuery()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the file with its cleaned text. It returns False after showing the error when the
    ''' file cannot be read or written.
    ''' </summary>
    Function comprobarFichero(ByVal fichero As String) As Boolean
        Try
            Dim rtext As String = File.ReadAllText(fichero)
            ' Only this exact text is removed; a variant containing whitespace stays.
            rtext = rtext.Replace("<Id><PrvtId/></Id>", "")
            rtext = QuitarNoValido(rtext)
            File.WriteAllText(fichero, rtext)
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function
End Class
