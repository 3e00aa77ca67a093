' Creates or empties SQL Server tables over the shared connection `Datos.db`. Each method builds a
' literal DDL or DML string, opens the connection only if it is not already open, and runs the
' string with ExecuteNonQuery. Any exception is shown in a message box and swallowed, so callers
' never learn whether the table exists afterwards. The methods that also add a primary key run
' CREATE TABLE and then ALTER TABLE in that order on the same command. A failing CREATE, such as
' when the table already exists, jumps to the Catch and skips the key step. None of the methods
' closes the connection.
Imports System.Data.SqlClient

Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a three-column table keyed by nothing, so the same Cliente/Factura pair can appear in
    ''' many rows. A second call fails because the table exists, shows that error, and returns
    ''' normally.
    ''' </summary>
    Private Sub CrearTablaErroresEnvio()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""


            sSQL = "CREATE TABLE [dbo].[TmpERroresenvio](" &
                    " [Cliente] [int] NOT NULL," &
                    " [Factura] [int] NOT NULL," &
                    " [Incidencia]  [nvarchar](1000) NULL);"

            cm.CommandText = sSQL
            ' Opens the connection only when it is not open and leaves it open afterwards, so
            ' later methods in this class reuse the same open connection.
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Removes every row but keeps the table. It depends on CrearTablaErroresEnvio having created
    ''' the table, otherwise the error is only shown.
    ''' </summary>
    Private Sub VaciarTablaErroresEnvio()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""

            sSQL = "delete from [TmpERroresenvio] "

            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the email-with-PDF log table in two steps: columns first, then a clustered key on
    ''' Empresa, Usuario and Fecha. Two log rows for the same company and user with an identical
    ''' datetime would break that key.
    ''' </summary>
    Private Sub CrearTabla2()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""


            sSQL = "CREATE TABLE [dbo].[LogEnvioEmailPDF](" &
                    " [Empresa] [int] NOT NULL," &
                    " [Usuario] [int] NOT NULL," &
                    " [Fecha] [datetime] NOT NULL," &
                    " [EmailOrigen] [nvarchar](100) NULL," &
                    " [EmailDestino] [nvarchar](100) NULL," &
                    " [DatoAdjunto] [nvarchar](200) NULL," &
                    " [Factura] [nvarchar](20) NULL," &
                    " [CodAbonado] [bigint] NULL," &
                    " [NombreAbonado] [nvarchar](100) NULL," &
                    " [CCO] [nvarchar](100) NULL);"

            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()

            ' Adds the key as a separate statement on the table that was just created. It is
            ' reached only when CREATE succeeded, so a pre-existing table keeps whatever key it
            ' already had.
            sSQL = "ALTER TABLE [LogEnvioEmailPDF] " &
                   "ADD CONSTRAINT [PK_LogEnvioEmailPDF] " &
                   "PRIMARY KEY CLUSTERED ([Empresa],[Usuario],[Fecha]);"
            cm.CommandText = sSQL
            ' The connection was opened before the CREATE and is not closed between the two
            ' statements, so this check normally finds it already open.
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the per-company email configuration table. The key on Empresa alone allows one
    ''' settings row per company, including SMTP host, port, SSL flag as an int, CCO and a signature
    ''' of up to 4000 characters.
    ''' </summary>
    Private Sub CrearTabla()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""


            sSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropio](" &
                    "[Empresa] [int] NOT NULL," &
                    "[NombreMostrar] [nvarchar](100) NULL," &
                    "[DireccionEmail] [nvarchar](100) NULL," &
                    "[Usuario] [nvarchar](100) NULL," &
                    "[Password] [nvarchar](100) NULL," &
                    "[SMTP] [nvarchar](100) NULL," &
                    "[Puerto] [int] NULL," &
                    "[SSL] [int] NULL," &
                    "[Asunto] [nvarchar](100) NULL," &
                    "[CCO] [nvarchar](100) NULL," &
                    "[Firma] [nvarchar](4000) NULL);"

            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()

            ' If this ALTER fails after CREATE succeeded, the table remains without a primary key
            ' and only the message reports it.
            sSQL = "ALTER TABLE [ConfiguracionEmailPropio] " &
                   "ADD CONSTRAINT [PK_ConfiguracionEmailPropio] " &
                   "PRIMARY KEY CLUSTERED ([Empresa]);"
            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same columns and single-column key as CrearTabla but under a different table name.
    ''' Rows here are independent of ConfiguracionEmailPropio, so each company can have one row in
    ''' each table.
    ''' </summary>
    Private Sub CrearTablaB()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""


            sSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioB](" &
                    "[Empresa] [int] NOT NULL," &
                    "[NombreMostrar] [nvarchar](100) NULL," &
                    "[DireccionEmail] [nvarchar](100) NULL," &
                    "[Usuario] [nvarchar](100) NULL," &
                    "[Password] [nvarchar](100) NULL," &
                    "[SMTP] [nvarchar](100) NULL," &
                    "[Puerto] [int] NULL," &
                    "[SSL] [int] NULL," &
                    "[Asunto] [nvarchar](100) NULL," &
                    "[CCO] [nvarchar](100) NULL," &
                    "[Firma] [nvarchar](4000) NULL);"

            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()

            sSQL = "ALTER TABLE [ConfiguracionEmailPropioB] " &
                   "ADD CONSTRAINT [PK_ConfiguracionEmailPropioB] " &
                   "PRIMARY KEY CLUSTERED ([Empresa]);"
            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same schema as CrearTabla again, in its own table with its own primary-key
    ''' constraint name. Constraint names must be unique in the schema, which is why each variant
    ''' uses a distinct name.
    ''' </summary>
    Private Sub CrearTablaMas()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""


            sSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioMas](" &
                    "[Empresa] [int] NOT NULL," &
                    "[NombreMostrar] [nvarchar](100) NULL," &
                    "[DireccionEmail] [nvarchar](100) NULL," &
                    "[Usuario] [nvarchar](100) NULL," &
                    "[Password] [nvarchar](100) NULL," &
                    "[SMTP] [nvarchar](100) NULL," &
                    "[Puerto] [int] NULL," &
                    "[SSL] [int] NULL," &
                    "[Asunto] [nvarchar](100) NULL," &
                    "[CCO] [nvarchar](100) NULL," &
                    "[Firma] [nvarchar](4000) NULL);"

            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()

            sSQL = "ALTER TABLE [ConfiguracionEmailPropioMas] " &
                   "ADD CONSTRAINT [PK_ConfiguracionEmailPropioMas] " &
                   "PRIMARY KEY CLUSTERED ([Empresa]);"
            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Adds a non-null one-character Tipo column ahead of the shared email settings columns. This
    ''' lets a company keep several configurations told apart by that character.
    ''' </summary>
    Private Sub CrearTablaIndiv()
        Try
            Dim cm As New SqlCommand("", Datos.db)
            Dim sSQL As String = ""


            sSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioIndiv](" &
                    "[Empresa] [int] NOT NULL," &
                    "Tipo nvarchar(1) not null," &
                    "[NombreMostrar] [nvarchar](100) NULL," &
                    "[DireccionEmail] [nvarchar](100) NULL," &
                    "[Usuario] [nvarchar](100) NULL," &
                    "[Password] [nvarchar](100) NULL," &
                    "[SMTP] [nvarchar](100) NULL," &
                    "[Puerto] [int] NULL," &
                    "[SSL] [int] NULL," &
                    "[Asunto] [nvarchar](100) NULL," &
                    "[CCO] [nvarchar](100) NULL," &
                    "[Firma] [nvarchar](4000) NULL);"

            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()

            sSQL = "ALTER TABLE [ConfiguracionEmailPropioIndiv] " &
                   "ADD CONSTRAINT [PK_ConfiguracionEmailPropioIndiv] " &
                   "PRIMARY KEY CLUSTERED ([Empresa],Tipo);"
            cm.CommandText = sSQL
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            cm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
