' Handles the customer range filters, the e-invoice and Excel actions of the invoice-control form,
' plus Crystal Reports wrapper classes. Both customer pickers feed the "desde"/"hasta" code and
' name boxes through one shared popup grid, gridBuscar, whose screen position records which button
' opened it and which row of boxes a double-click fills. Every filter change ends in MostrarDatos,
' which refreshes gridDatos and dtDatos from the current filters. The e-invoice and Excel buttons
' then act on that refreshed data. The Cached* classes give Crystal Reports a way to build a fresh
' report instance each time it asks for one.
Imports WinSCP

Partial Public Class frmControlFactuTelsaNor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves the typed "to" customer code to its name for the current company (CodigoEmpresa)
    ''' and reloads the data; a blank code just clears the name box.
    ''' </summary>
    Private Sub txtHastaCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHastaCliente.LostFocus

        Try
            If txtHastaCliente.Text = "" Then
                txtNomHastaCliente.Text = ""
            Else
                ' ISNULL turns a NULL name into an empty string, and ExecuteScalar returns Nothing
                ' when no row matches, so both cases reach the "not found" branch below.
                Dim sqlCom As New SqlClient.SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                sqlCom.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                sqlCom.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtHastaCliente.Text)
                ' The shared connection db is opened on demand and is not closed here, so later
                ' commands on the form reuse it.
                If db.State <> ConnectionState.Open Then db.Open()
                Dim nombre As String = sqlCom.ExecuteScalar
                ' An unknown code or a blank name clears both boxes, so no code stays in the box
                ' without a matching name.
                If nombre Is Nothing OrElse nombre.Trim = "" Then
                    txtHastaCliente.Text = ""
                    txtNomHastaCliente.Text = ""
                Else
                    txtNomHastaCliente.Text = nombre
                End If
            End If

            ' MostrarDatos also runs after a successful lookup or a clear; a non-numeric code
            ' makes Integer.Parse throw first, so the message is shown and the reload is skipped.
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try

    End Sub

    ''' <summary>
    ''' One handler serves all six search buttons: 1 and 4 list customers by code, 3 and 6 list them
    ''' by name, and 2 and 5 filter by the name already typed in the box.
    ''' </summary>
    Private Sub btnBuscarClienteDesde1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btnBuscarClienteDesde1.Click, btnBuscarClienteDesde2.Click, btnBuscarClienteDesde3.Click, btnBuscarClienteHasta1.Click,
        btnBuscarClienteHasta2.Click, btnBuscarClienteHasta3.Click

        Dim nCase As Integer = -1
        Dim sSql As String
        Dim nombreBuscado As String = ""

        ' The six characters after the 16-character prefix "btnBuscarCliente" name the button; for
        ' btnBuscarClienteHasta2 that gives "Hasta2", so nCase = 5.
        Select Case CType(sender, Button).Name.Substring(16, 6)
            Case "Desde1"
                nCase = 1
            Case "Desde2"
                nCase = 2
            Case "Desde3"
                nCase = 3
            Case "Hasta1"
                nCase = 4
            Case "Hasta2"
                nCase = 5
            Case "Hasta3"
                nCase = 6
        End Select

        sSql = ""
        ' Cases 1 to 3 serve the "desde" row and 4 to 6 the "hasta" row, and the paired cases
        ' share the same SQL.
        Select Case nCase
            Case 1, 4
                sSql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa order by codabonado"
            Case 2
                nombreBuscado = txtNomDesdeCliente.Text
                ' The LIKE clause is added only when the name box has non-blank text; otherwise
                ' the whole company list is returned, sorted by name.
                sSql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa " & IIf(txtNomDesdeCliente.Text.Trim <> "", " and nombreabonado like @nombre", "") & " order by nombreabonado"
            Case 3, 6
                sSql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa order by nombreabonado"
            Case 5
                nombreBuscado = txtNomHastaCliente.Text
                sSql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa " & IIf(txtNomHastaCliente.Text.Trim <> "", " and nombreabonado like @nombre", "") & " order by nombreabonado"
        End Select


        Dim sqlCom As New SqlClient.SqlCommand(sSql, db)
        sqlCom.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        ' @NOMBRE is added for every case and wrapped in % signs, so typing "GAS" matches any name
        ' that contains GAS; queries without the LIKE clause just don't reference it.
        sqlCom.Parameters.AddWithValue("@NOMBRE", "%" & nombreBuscado & "%")
        Dim dataAdapter As New SqlClient.SqlDataAdapter(sqlCom)

        ' A new DataTable replaces dtBusqueda on every click, so the popup always shows the result
        ' of the latest query.
        dtBusqueda = New DataTable
        dataAdapter.Fill(dtBusqueda)

        ' The X coordinate (270, 271 or 272) records which button opened the grid, and the Y
        ' coordinate (197 or 223) records the row; gridBuscar_DoubleClick relies on that Y value.
        Select Case nCase
            Case 1
                ' Pressing the same button again while its grid is showing hides it; any other
                ' button moves the grid, rebinds it and shows it.
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(270, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If

            Case 2
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(271, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If

            Case 3
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(272, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If


            Case 4
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(270, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If


            Case 5
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(271, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If


            Case 6
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(272, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If


        End Select



    End Sub

    ''' <summary>
    ''' Copies the code and name from the current grid row into the row of boxes that opened the
    ''' grid, then closes the grid and reloads.
    ''' </summary>
    Private Sub gridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBuscar.DoubleClick

        Try
            ' Y = 197 means a "desde" button opened the grid and 223 means a "hasta" button did;
            ' any other position copies nothing but still hides the grid.
            Select Case gridBuscar.Location.Y
                Case 197
                    txtDesdeCliente.Text = gridBuscar.Columns(0).Text
                    txtNomDesdeCliente.Text = gridBuscar.Columns(1).Text
                Case 223
                    txtHastaCliente.Text = gridBuscar.Columns(0).Text
                    txtNomHastaCliente.Text = gridBuscar.Columns(1).Text
            End Select
            gridBuscar.Visible = False
            ' The reload runs only after both boxes are filled, so MostrarDatos sees the complete
            ' new range.
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Each radio button or filter whose state changes raises this event, so one click can cause
    ''' more than one call to MostrarDatos.
    ''' </summary>
    Private Sub rbAT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        rbFacturaEMan.CheckedChanged, rbFacturaEAuto.CheckedChanged, filtroEmail.CheckedChanged,
        filtroWeb.CheckedChanged

        ' The XML options group shows only while one of the two e-invoice modes is selected.
        If rbFacturaEMan.Checked OrElse rbFacturaEAuto.Checked Then
            gbXML.Visible = True
        Else
            gbXML.Visible = False
        End If

        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Builds one FacturaEGas per selected row of gridDatos and then reports how many were created.
    ''' </summary>
    Private Sub btnFacturaE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFacturaE.Click

        ' With Resume Next, an error shows its message and execution continues at the statement
        ' after the one that failed, so one bad row does not stop the loop.
        On Error GoTo salir

        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If

        Dim Formateado As Integer = 0
        ' Formateado is 1 when the UTF-8 option is checked and 0 otherwise, and it is passed on to
        ' each FacturaEGas.
        If rbUTF8.Checked Then Formateado = 1
        Dim Ok As Boolean
        Dim Contadas As Integer = 0
        For I = 1 To gridDatos.SelectedRows.Count
            ' Ok is reset for each row, so a row is counted only if Ok is True once the
            ' FacturaEGas construction has run.
            Ok = False
            Dim factura As Integer? = Nothing
            ' If Factura is DBNull, CInt raises an error; the handler resumes at the HasValue
            ' check, factura is still Nothing, and the row is skipped without being counted.
            factura = CInt(dtDatos.Rows(gridDatos.SelectedRows(I - 1))("Factura"))
            If factura.HasValue Then
                Dim nuevo As New FacturaEGas(factura.Value, Ok, Formateado)
            End If
            If Ok = True Then Contadas += 1
        Next
        ' The count covers only the successes, so if 3 rows are selected and 1 fails, the message
        ' reads "2 Factura(s)-E creada(s)".
        MessageBox.Show(Contadas & " Factura(s)-E creada(s)")


        Exit Sub
salir:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExcel.Click

        Try
            ' Exports whatever gridDatos is bound to, into the AppPath(True) folder; the
            ' yyyyMMdd_HHmmss stamp goes down to seconds, so two exports in the same second get
            ' the same file name.
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ListadoEmailFacturasGas_" & Format(Date.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx", True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub
End Class

''' <summary>
''' Lets Crystal Reports ask for crConsulFacturas instances through ICachedReport; each CreateReport
''' call builds a new report.
''' </summary>
<Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedcrConsulFacturas
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim Report As crConsulFacturas = New crConsulFacturas
        ' The component's Site is handed on, so the report joins the same design-time container as
        ' this component.
        Report.Site = Me.Site
        Return Report
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' Returning Nothing supplies no customized key for the request.
        Dim key As String = Nothing
        Return key
    End Function

    ''' <summary>
    ''' The setter discards the value, so the timeout always reads as the library's DEFAULT_TIMEOUT
    ''' constant.
    ''' </summary>
    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As System.TimeSpan)
        End Set
    End Property

    ''' <summary>
    ''' Always reports the report as cacheable; assigning a value has no effect.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Always False, so database logon information is not shared; assigning a value has no effect.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
End Class

''' <summary>
''' Same caching wrapper, but it builds crConsulFacturas560 instead.
''' </summary>
<Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedcrConsulFacturas560
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim Report As crConsulFacturas560 = New crConsulFacturas560
        Report.Site = Me.Site
        Return Report
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing
        Return key
    End Function

    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As System.TimeSpan)
        End Set
    End Property

    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
End Class

''' <summary>
''' Strongly typed report class bound to the embedded report "IxveVex.crInformeLiqui.rpt".
''' </summary>
Public Class crInformeLiqui
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' The empty constructor leaves all loading to the ReportClass base, which finds the report
    ''' through the resource-name properties below.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Short resource name; as with the other properties here, assigning a value is ignored.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "crInformeLiqui.rpt"
        End Get
        Set(ByVal value As String)
            '對ResourceName設定不做任何動作
        End Set
    End Property

    ''' <summary>
    ''' Always reports True, and the empty setter keeps it that way.
    ''' </summary>
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Namespace-qualified name of the embedded .rpt resource, the one used to find the report
    ''' layout in the assembly.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "IxveVex.crInformeLiqui.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Section1 to Section5 map in order to ReportDefinition.Sections indexes 0 to 4, so they are
    ''' valid only while the layout has at least five sections; the attributes hide them from the
    ''' property grid and designer serialization.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

End Class

''' <summary>
''' Caching wrapper for crInformeLiqui, with the same fixed settings as the two wrappers above.
''' </summary>
<Global.System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedcrInformeLiqui
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim Report As crInformeLiqui = New crInformeLiqui
        Report.Site = Me.Site
        Return Report
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing
        Return key
    End Function

    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As System.TimeSpan)
        End Set
    End Property

    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
End Class
