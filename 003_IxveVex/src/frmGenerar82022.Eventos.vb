Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports IxveVex.Datos
Imports System.ComponentModel
Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

#Region "Eventos"

    ''' <summary>
    ''' Evento click de Importar el código de municipio de la base de datos del INE
    ''' </summary>
    Private Sub btnImportarMunicipios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportarMunicipios.Click


        Try
            If Not System.IO.File.Exists(Datos.AppPath(True) & "MunicipiosINE.xls") Then
                MessageBox.Show("No se ha encontrado el archivo con los códigos de Municipios en la carpeta de la aplicación", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' CREATE fails when the table already exists, and that error is ignored, so the table
            ' exists; it is emptied only after the sheet's rows have been read.
            Try
                Dim sSQLCreateTable As String = "CREATE TABLE [dbo].[MunicipiosINE]" &
                  "([Provincia] [nvarchar](2) NULL," &
                  "[Municipio] [nvarchar](3) NULL," &
                  "[DC] [int] NULL," &
                  "[Nombre] [nvarchar](80) NULL) " &
                  "ON [PRIMARY]"
                Dim Command As SqlCommand = New SqlCommand(sSQLCreateTable, Datos.db)
                Command.ExecuteNonQuery()
            Catch ex As Exception

            End Try


            ' ahora cargamos el archivo  
            Dim com2 As New SqlCommand("select * from MunicipiosINE where Provincia = -1", Datos.db)
            Dim adapter2 As New SqlDataAdapter(com2)
            ' The builder derives the INSERT that Update runs from that select.
            Dim builder2 As New SqlCommandBuilder(adapter2)
            ' The select matches no row, so Fill brings only the column schema and every row added
            ' below is new.
            Dim table2 As New DataTable()
            adapter2.Fill(table2)

            Dim NombreHoja As String
            NombreHoja = "dic11"

            Dim dt = New DataTable
            ' IMEX=1 returns mixed-type columns as text.
            Dim ConStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Datos.AppPath(True) & "MunicipiosINE.xls;Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
            Dim da = New OleDbDataAdapter("SELECT * FROM [" & NombreHoja & "$]", ConStr)
            dt = New DataTable
            da.Fill(dt)
            For Each r In dt.Rows
                ' With HDR=NO any heading lines arrive as data; only rows whose first cell reads 1
                ' are loaded.
                If Not r(0).ToString = "1" Then Continue For
                Dim re As DataRow = table2.NewRow()
                re("Provincia") = r(1).ToString
                re("Municipio") = r(2).ToString
                re("DC") = r(3).ToString
                re("Nombre") = r(4).ToString
                table2.Rows.Add(re)
            Next

            Try
                ' Errors are ignored here so a missing table does not stop the import.
                Dim Command As SqlCommand = New SqlCommand("delete from MunicipiosINE", Datos.db)
                Command.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            adapter2.Update(table2)

            Me.Cursor = Cursors.Default

            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' The reset above is skipped on any failure, so the cursor is restored here.
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


    End Sub

    ''' <summary>
    ''' Evento para ocultar el gif de carga cuando acaba el proceso
    ''' </summary>
    Private Sub bgf2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf2.RunWorkerCompleted
        cargando2.Visible = False

    End Sub

#End Region

End Class
