' Creates and empties SQL Server tables used by the email-sending process: an error log for failed
' sends, a log of sent PDF emails, and several email-configuration tables that share one column
' layout. Every routine runs its statements through one SqlCommand on db, opening db first if it
' is not open, and shows any exception's message in a message box without rethrowing it. Each
' table-creating routine runs CREATE TABLE and then, where present, ALTER TABLE to add the primary
' key, so a failed CREATE also skips the key. Existetabla reports whether a table name is already
' in the catalog.
Imports IxveVex.modEnergia
Imports IxveVex.modFunciones110
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Command
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports ClosedXML.Excel
Imports System.Data.SqlClient
Imports SybeVio
Imports Newtonsoft.Json

Imports ICSharpCode.SharpZipLib.Zip
Imports WinSCP

Partial Public Class frmControlFactuTelsaNorMulti
    Inherits System.Windows.Forms.Form

#Region "Proceso de envio email"

    ''' <summary>
    ''' Builds the send-error table with one row per client and invoice plus a free-text incident of
    ''' up to 1000 characters. It has no primary key, so the same client and invoice can be logged
    ''' more than once. If the table already exists, SQL Server raises an error, which ends up in
    ''' the message box below.
    ''' </summary>
    Private Sub CrearTablaErroresEnvio()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla del log de errores de envio de emails
            Consulta = "CREATE TABLE [dbo].[TmpERroresenvio](" _
             & " [Cliente] [int] NOT NULL," _
             & " [Factura] [int] NOT NULL," _
             & " [Incidencia]  [nvarchar](1000) NULL" _
             & ");"
            Comando.CommandText = Consulta
            ' The command can run only on an open connection, so db is opened here if needed; it
            ' is left open afterwards for the later routines to reuse.
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()


        Catch ex As Exception
            ' Errors are only shown to the user. The routine then returns normally, so the caller
            ' cannot tell whether the table was created.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Removes every row from the send-error table but keeps the table and its columns. If the
    ''' table does not exist, the DELETE fails and only the message box reports it.
    ''' </summary>
    Private Sub VaciarTablaErroresEnvio()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla del log de errores de envio de emails
            Consulta = "delete from [TmpERroresenvio] "

            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the log of emails sent with a PDF attachment, holding sender, recipient, attachment,
    ''' invoice, subscriber code and name, and the blind-copy address. The table is created first
    ''' and the key is added afterwards, as a separate statement on the same command.
    ''' </summary>
    Private Sub CrearTabla2()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla 
            Consulta = "CREATE TABLE [dbo].[LogEnvioEmailPDF](" _
             & " [Empresa] [int] NOT NULL," _
             & " [Usuario] [int] NOT NULL," _
             & " [Fecha] [datetime] NOT NULL," _
             & " [EmailOrigen] [nvarchar](100) NULL," _
             & " [EmailDestino] [nvarchar](100) NULL," _
             & " [DatoAdjunto] [nvarchar](200) NULL," _
             & " [Factura] [nvarchar](20) NULL," _
             & " [CodAbonado] [bigint] NULL," _
             & " [NombreAbonado] [nvarchar](100) NULL," _
             & " [CCO] [nvarchar](100) NULL" _
             & ");"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

            'Clave PK
            Consulta = "ALTER TABLE [LogEnvioEmailPDF] ADD CONSTRAINT [PK_LogEnvioEmailPDF] PRIMARY KEY CLUSTERED ([Empresa],[Usuario],[Fecha]);"
            ' With the key on (Empresa, Usuario, Fecha), a second log row for the same company and
            ' user with an identical datetime is rejected. If this statement fails, the table
            ' remains without a key.
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Creates the per-company email account configuration: display name, address, login, password,
    ''' SMTP host, port, an integer SSL flag, subject, blind copy and signature of up to 4000
    ''' characters. Because the key is Empresa alone, each company can hold only one row.
    ''' </summary>
    Private Sub CrearTabla()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla 
            Consulta = "CREATE TABLE [dbo].[ConfiguracionEmailPropio](" _
             & "[Empresa] [int] NOT NULL," _
             & "[NombreMostrar] [nvarchar](100) NULL," _
             & "[DireccionEmail] [nvarchar](100) NULL," _
             & "[Usuario] [nvarchar](100) NULL," _
             & "[Password] [nvarchar](100) NULL," _
             & "[SMTP] [nvarchar](100) NULL," _
             & "[Puerto] [int] NULL," _
             & "[SSL] [int] NULL," _
             & "[Asunto] [nvarchar](100) NULL," _
             & "[CCO] [nvarchar](100) NULL," _
             & "[Firma] [nvarchar](4000) NULL" _
             & ");"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

            'Clave PK
            Consulta = "ALTER TABLE [ConfiguracionEmailPropio] ADD CONSTRAINT [PK_ConfiguracionEmailPropio] PRIMARY KEY CLUSTERED ([Empresa]);"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same columns and single-column Empresa key as CrearTabla, but in a separate table, so each
    ''' company can keep another independent configuration row here.
    ''' </summary>
    Private Sub CrearTablaB()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla 
            Consulta = "CREATE TABLE [dbo].[ConfiguracionEmailPropioB](" _
             & "[Empresa] [int] NOT NULL," _
             & "[NombreMostrar] [nvarchar](100) NULL," _
             & "[DireccionEmail] [nvarchar](100) NULL," _
             & "[Usuario] [nvarchar](100) NULL," _
             & "[Password] [nvarchar](100) NULL," _
             & "[SMTP] [nvarchar](100) NULL," _
             & "[Puerto] [int] NULL," _
             & "[SSL] [int] NULL," _
             & "[Asunto] [nvarchar](100) NULL," _
             & "[CCO] [nvarchar](100) NULL," _
             & "[Firma] [nvarchar](4000) NULL" _
             & ");"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

            'Clave PK
            Consulta = "ALTER TABLE [ConfiguracionEmailPropioB] ADD CONSTRAINT [PK_ConfiguracionEmailPropioB] PRIMARY KEY CLUSTERED ([Empresa]);"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same layout and Empresa key as CrearTabla, in its own table.
    ''' </summary>
    Private Sub CrearTablaC()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla 
            Consulta = "CREATE TABLE [dbo].[ConfiguracionEmailPropioC](" _
             & "[Empresa] [int] NOT NULL," _
             & "[NombreMostrar] [nvarchar](100) NULL," _
             & "[DireccionEmail] [nvarchar](100) NULL," _
             & "[Usuario] [nvarchar](100) NULL," _
             & "[Password] [nvarchar](100) NULL," _
             & "[SMTP] [nvarchar](100) NULL," _
             & "[Puerto] [int] NULL," _
             & "[SSL] [int] NULL," _
             & "[Asunto] [nvarchar](100) NULL," _
             & "[CCO] [nvarchar](100) NULL," _
             & "[Firma] [nvarchar](4000) NULL" _
             & ");"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

            'Clave PK
            Consulta = "ALTER TABLE [ConfiguracionEmailPropioC] ADD CONSTRAINT [PK_ConfiguracionEmailPropioC] PRIMARY KEY CLUSTERED ([Empresa]);"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same layout and Empresa key as CrearTabla, in its own table.
    ''' </summary>
    Private Sub CrearTablaD()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla 
            Consulta = "CREATE TABLE [dbo].[ConfiguracionEmailPropioD](" _
             & "[Empresa] [int] NOT NULL," _
             & "[NombreMostrar] [nvarchar](100) NULL," _
             & "[DireccionEmail] [nvarchar](100) NULL," _
             & "[Usuario] [nvarchar](100) NULL," _
             & "[Password] [nvarchar](100) NULL," _
             & "[SMTP] [nvarchar](100) NULL," _
             & "[Puerto] [int] NULL," _
             & "[SSL] [int] NULL," _
             & "[Asunto] [nvarchar](100) NULL," _
             & "[CCO] [nvarchar](100) NULL," _
             & "[Firma] [nvarchar](4000) NULL" _
             & ");"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

            'Clave PK
            Consulta = "ALTER TABLE [ConfiguracionEmailPropioD] ADD CONSTRAINT [PK_ConfiguracionEmailPropioD] PRIMARY KEY CLUSTERED ([Empresa]);"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same configuration columns plus a one-character Tipo. The key (Empresa, Tipo) lets one
    ''' company hold several rows, one per distinct Tipo value; for example, Tipo values A and B for
    ''' company 1 give two allowed rows.
    ''' </summary>
    Private Sub CrearTablaIndiv()
        Try
            Dim Comando As New SqlCommand("", db)
            Dim Consulta As String = ""

            'Tabla 
            Consulta = "CREATE TABLE [dbo].[ConfiguracionEmailPropioIndiv](" _
             & "[Empresa] [int] NOT NULL,Tipo nvarchar(1) not null," _
             & "[NombreMostrar] [nvarchar](100) NULL," _
             & "[DireccionEmail] [nvarchar](100) NULL," _
             & "[Usuario] [nvarchar](100) NULL," _
             & "[Password] [nvarchar](100) NULL," _
             & "[SMTP] [nvarchar](100) NULL," _
             & "[Puerto] [int] NULL," _
             & "[SSL] [int] NULL," _
             & "[Asunto] [nvarchar](100) NULL," _
             & "[CCO] [nvarchar](100) NULL," _
             & "[Firma] [nvarchar](4000) NULL" _
             & ");"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

            'Clave PK
            Consulta = "ALTER TABLE [ConfiguracionEmailPropioIndiv] ADD CONSTRAINT [PK_ConfiguracionEmailPropioIndiv] PRIMARY KEY CLUSTERED ([Empresa],Tipo);"
            Comando.CommandText = Consulta
            If db.State <> ConnectionState.Open Then db.Open()
            Comando.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Counts the catalog rows whose name matches NombreTabla and returns True for a nonzero count.
    ''' The match ignores schema, and INFORMATION_SCHEMA.TABLES also lists views, so a view with
    ''' that name also gives True.
    ''' </summary>
    Public Function Existetabla(ByVal NombreTabla As String) As Boolean

        ' Any runtime error jumps to L0. After the message is shown there, the function ends
        ' without a Return and gives the Boolean default, False.
        On Error GoTo L0
        Dim res As Boolean = False

        Dim Comando As New SqlCommand
        Comando.Connection = db
        Comando.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        ' A null name is replaced by an empty string so the parameter always carries a value; an
        ' empty name matches no table and gives False.
        Comando.Parameters.AddWithValue("@NombreTabla", If(NombreTabla, ""))
        If db.State <> ConnectionState.Open Then db.Open()

        ' COUNT(*) always returns one non-null number, so the scalar converts directly to Integer.
        Dim Tabla1 As Integer = Comando.ExecuteScalar

        If Tabla1 <> 0 Then
            res = True
        Else
            res = False
        End If

        Return res
' This label is reached only through the error handler, because the normal path has already
' returned above.
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Function


#End Region

End Class
