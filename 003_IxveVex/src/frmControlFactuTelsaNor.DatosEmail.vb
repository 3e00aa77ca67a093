' On load, the form makes sure two SQL Server tables exist: a per-company email configuration
' table and a log of PDF emails sent. Each is created with a clustered primary key when it is
' missing, and the current company's settings are then loaded into the form's fields.
' CargarDatosEmail builds the shared command, adapter, command builder and DataTable fields that
' MostrarDatosEmail and GuardarDatosEmail then rely on, so it must run before either of them.
' Every routine works through the shared connection db, opening it only when it is not already
' open. Errors are shown in a message box instead of being passed to the caller.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Net.Mail

Imports System.Data.SqlClient
Imports ClosedXML.Excel

Partial Public Class frmControlFactuTelsaNor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If the CREATE TABLE statement throws, for example because the table already exists, control
    ''' jumps to the Catch block and the primary key is never added.
    ''' </summary>
    Private Sub CrearTabla2()
        Try
            Dim comando As New SqlCommand("", db)
            Dim Sql As String = ""
            Sql = "CREATE TABLE [dbo].[LogEnvioEmailPDF](" & _
  " [Empresa] [int] NOT NULL," & _
  " [Usuario] [int] NOT NULL," & _
  " [Fecha] [datetime] NOT NULL," & _
  " [EmailOrigen] [nvarchar](100) NULL," & _
  " [EmailDestino] [nvarchar](100) NULL," & _
  " [DatoAdjunto] [nvarchar](200) NULL," & _
  " [Factura] [nvarchar](20) NULL," & _
  " [CodAbonado] [bigint] NULL," & _
  " [NombreAbonado] [nvarchar](100) NULL," & _
  " [CCO] [nvarchar](100) NULL);"

            comando.CommandText = Sql
            ' The connection is opened only if needed and is left open afterwards for the later
            ' commands and routines.
            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            comando.ExecuteNonQuery()

            ' The key is company, user and timestamp, so two log rows for the same company and
            ' user with an identical Fecha are rejected.
            Sql = "ALTER TABLE [LogEnvioEmailPDF] ADD CONSTRAINT [PK_LogEnvioEmailPDF] PRIMARY KEY CLUSTERED" & _
    " ([Empresa],[Usuario],[Fecha]);"

            comando.CommandText = Sql
            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            comando.ExecuteNonQuery()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub CrearTabla()
        Try
            Dim comando As New SqlCommand("", db)
            Dim Sql As String = ""
            Sql = "CREATE TABLE [dbo].[ConfiguracionEmailPropio](" & _
  "[Empresa] [int] NOT NULL," & _
  "[NombreMostrar] [nvarchar](100) NULL," & _
  "[DireccionEmail] [nvarchar](100) NULL," & _
  "[Usuario] [nvarchar](100) NULL," & _
  "[Password] [nvarchar](100) NULL," & _
  "[SMTP] [nvarchar](100) NULL," & _
  "[Puerto] [int] NULL," & _
  "[SSL] [int] NULL," & _
  "[Asunto] [nvarchar](100) NULL," & _
  "[CCO] [nvarchar](100) NULL," & _
  "[Firma] [nvarchar](4000) NULL);"

            comando.CommandText = Sql
            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            comando.ExecuteNonQuery()

            ' Keying on Empresa alone allows at most one configuration row per company, which is
            ' why the other routines only ever read or write Rows(0).
            Sql = "ALTER TABLE [ConfiguracionEmailPropio] ADD CONSTRAINT [PK_ConfiguracionEmailPropio] PRIMARY KEY CLUSTERED" & _
    " ([Empresa]);"

            comando.CommandText = Sql
            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            comando.ExecuteNonQuery()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Public Function Existetabla(ByVal NombreTabla As String) As Boolean
        On Error GoTo L0
        Dim sTabla As Integer
        Dim bExistetabla As Boolean
        bExistetabla = False
        Dim cmdTabla As New SqlClient.SqlCommand

        cmdTabla.Connection = db
        cmdTabla.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        ' A Nothing name is sent as an empty string. The match is on table_name only, so a table
        ' with this name in any schema counts.
        cmdTabla.Parameters.AddWithValue("@NombreTabla", If(NombreTabla, ""))
        If db.State = ConnectionState.Open Then
        Else
            db.Open()
        End If
        ' The count is turned into a flag: for example, a count of 1 gives True and a count of 0
        ' gives False.
        sTabla = CInt(cmdTabla.ExecuteScalar)
        If Not sTabla = 0 Then
            bExistetabla = True
        Else
            bExistetabla = False
        End If
        Return bExistetabla
' After an error the message is shown and the function ends without reaching Return, so it yields
' False. The load handler then tries to create the table.
L0:
        MessageBox.Show(Err.Description, "Welnerio")

    End Function
    Private Sub frmControlFactuTelsaNor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        If Existetabla("ConfiguracionEmailPropio") = False Then
            CrearTabla()
        End If

        If Existetabla("LogEnvioEmailPDF") = False Then
            CrearTabla2()
        End If
        CargarDatosEmail()
        MostrarDatosEmail()
        Me.WindowState = FormWindowState.Maximized
        dtDatos = New DataTable
        MostrarDatos()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Resume Next carries on with the statement after the one that failed, so one failing step
        ' does not stop the rest of the form from loading.
        Resume Next
    End Sub
    Private Sub CargarDatosEmail()
        Try
            ' These are kept in form fields so that GuardarDatosEmail can later save through the
            ' same adapter.
            cmdDatosEmail = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIO WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmail = New SqlClient.SqlDataAdapter(cmdDatosEmail)
            cbDatosEmail = New SqlClient.SqlCommandBuilder(daDatosEmail)
            ' The command builder derives UPDATE and INSERT from this SELECT. To build the UPDATE
            ' it needs the table's primary key, which CrearTabla defines on Empresa.
            daDatosEmail.UpdateCommand = cbDatosEmail.GetUpdateCommand
            daDatosEmail.InsertCommand = cbDatosEmail.GetInsertCommand
            dtDatosEmail = New DataTable
            daDatosEmail.Fill(dtDatosEmail)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub MostrarDatosEmail()
        Try
            ' If the company has no saved configuration, the text boxes keep their current
            ' contents.
            If dtDatosEmail.Rows.Count = 0 Then
            Else
                txtNombreMostrar.Text = dtDatosEmail.Rows(0).Item("NombreMostrar").ToString
                txtDireccion.Text = dtDatosEmail.Rows(0).Item("DireccionEmail").ToString
                txtUsuario.Text = dtDatosEmail.Rows(0).Item("Usuario").ToString
                txtPassword.Text = dtDatosEmail.Rows(0).Item("Password").ToString
                txtSMTP.Text = dtDatosEmail.Rows(0).Item("SMTP").ToString
                txtPuertoSMTP.Text = dtDatosEmail.Rows(0).Item("Puerto").ToString
                ' SSL is stored as an integer flag, so a stored 1 checks the box.
                chkSSL.Checked = IIf(dtDatosEmail.Rows(0).Item("SSL") = 1, True, False)
                txtAsunto.Text = dtDatosEmail.Rows(0).Item("Asunto").ToString
                txtCCO.Text = dtDatosEmail.Rows(0).Item("CCO").ToString
                txtFirma.Text = dtDatosEmail.Rows(0).Item("Firma").ToString
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GuardarDatosEmail()
        Try
            Dim DR As DataRow
            ' When no row exists, a new row carrying the company code is added, so Update sends an
            ' INSERT. Otherwise the loaded row is changed and Update sends an UPDATE.
            If dtDatosEmail.Rows.Count = 0 Then
                DR = dtDatosEmail.NewRow
                DR.Item("Empresa") = CodigoEmpresa
                dtDatosEmail.Rows.Add(DR)
            End If
            dtDatosEmail.Rows(0).Item("NombreMostrar") = txtNombreMostrar.Text
            dtDatosEmail.Rows(0).Item("DireccionEmail") = txtDireccion.Text
            dtDatosEmail.Rows(0).Item("Usuario") = txtUsuario.Text
            dtDatosEmail.Rows(0).Item("Password") = txtPassword.Text
            dtDatosEmail.Rows(0).Item("SMTP") = txtSMTP.Text
            ' The port text is converted to the column's int type when assigned. Text that cannot
            ' be converted throws, which the Catch block reports, and nothing is saved.
            dtDatosEmail.Rows(0).Item("Puerto") = txtPuertoSMTP.Text
            ' Written as 1 or 0 to match how MostrarDatosEmail reads it back.
            dtDatosEmail.Rows(0).Item("SSL") = IIf(chkSSL.Checked = True, 1, 0)
            dtDatosEmail.Rows(0).Item("Asunto") = txtAsunto.Text
            dtDatosEmail.Rows(0).Item("CCO") = txtCCO.Text
            dtDatosEmail.Rows(0).Item("Firma") = txtFirma.Text
            daDatosEmail.Update(dtDatosEmail)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
