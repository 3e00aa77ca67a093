Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

    Private Sub btnGenerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerar.Click
        ' A failing statement shows its message and execution resumes at the following statement,
        ' so the remaining forms still start.
        On Error GoTo error1
        ' With nothing checked the click does nothing and shows no message.
        If chkF0.Checked = False And chkF1.Checked = False And chkF1_1.Checked = False And chkF1bis.Checked = False And chkF2B.Checked = False And chkF11.Checked = False And chkF12.Checked = False And chkF20.Checked = False And chkF26D.Checked = False Then Exit Sub
        ' The municipality table check has to pass before any form starts.
        If comprobarTablaMunicipios(True) = False Then Exit Sub


        ' When form 1 is checked, only the date panel for form 1 opens and none of the other
        ' checked forms start on this click.
        If chkF1.Checked = True Then
            Formulario = "1"
            pnlFechaAlta.Location = New Point(205, 77)
            pnlFechaAlta.Visible = True
            pnlFechaAlta.BringToFront()
        Else
            If chkF0.Checked = True Then
                cargando0.Visible = True
                ' Assigning a new worker to a WithEvents field moves the Handles wiring to it, so
                ' a second click never hits a busy worker, but events from an earlier run still in
                ' progress stop reaching this form.
                bgf0 = New BackgroundWorker
                bgf0.RunWorkerAsync()
            End If

            If chkF1_1.Checked = True Then
                Formulario = "1_1"
                pnlFechaAlta.Location = New Point(205, 77)
                pnlFechaAlta.Visible = True
                pnlFechaAlta.BringToFront()
            End If

            If chkF1bis.Checked = True Then
                Formulario = "1b"
                pnlFechaAlta.Location = New Point(205, 77)
                pnlFechaAlta.Visible = True
                pnlFechaAlta.BringToFront()
            End If

            If chkF2B.Checked = True Then
                cargando2B.Visible = True
                bgf2B = New BackgroundWorker
                bgf2B.RunWorkerAsync()
            End If

            If chkF11.Checked = True Then
                cargando11.Visible = True
                bgf11 = New BackgroundWorker
                bgf11.RunWorkerAsync()

            End If

            If chkF12.Checked = True Then
                cargando12.Visible = True
                bgf12 = New BackgroundWorker
                bgf12.RunWorkerAsync()
            End If

            If chkF20.Checked = True Then
                ' Forms 1_1, 1b and 20 share one date panel and one Formulario value, so the last
                ' checked one wins (20 over 1b over 1_1).
                Formulario = "20"
                pnlFechaAlta.Location = New Point(205, 77)
                pnlFechaAlta.Visible = True
                pnlFechaAlta.BringToFront()
            End If


            If chkF26D.Checked = True Then
                cargando26D.Visible = True
                bgf26D = New BackgroundWorker
                bgf26D.RunWorkerAsync()
            End If

        End If

        Exit Sub
error1:
        MsgBox(Err.Description)
        Resume Next

    End Sub

#Region "Subs Formularios"

    ''' <summary>
    ''' Writes one semicolon-separated line per EMPRESA row, overwriting any earlier file.
    ''' </summary>
    Private Sub Formulario0()
        Try
            Dim CodigoEmp As String = CodigoEmpR1(Datos.CodigoEmpresa)
            'Consulta SQL para obtener los datos de la empresa
            Dim Consulta As String = "select oficio as COD_DIS, NombreEmpresa, NIF as CIF, email, '' as Persona, '' as Cargo, tel as telefono, '' as NIF,* from EMPRESA "
            'Aqui se crea el comando donde se indica la consulta y la conexion.
            Dim comando As New SqlCommand(Consulta, Datos.db)
            'Aqui se utiliza el SqlDataAdapter que sirve como puente entre el DataSet y la fuente de datos. 
            'Ejecuta el comando SELECT para devolver las filas de origen y coloca las filas devueltas en un DataTable de un DataSet.
            Dim da As New SqlDataAdapter(comando)
            'Creamos el Datatable
            Dim dt As New DataTable
            'Rellenamos el dt con los valores obtenidos por el dataAdapter.
            da.Fill(dt)
            'Aqui comprobamos que el DataTable no esta vacio.
            If dt.Rows.Count = 0 Then
                ' No file is written in this case.
                MsgBox("Formulario 0 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            'Aqui creamos el fichero.
            Dim sw As New StreamWriter(Datos.AppPath(True) & "\CIR4_2015_0_" & CodigoEmp & "_" & Now.Year - 1 & ".txt", False)
            'Recorremos cada Fila del DataTable.
            For Each row As DataRow In dt.Rows
                'escribimos en el fichero los datos cada dato, separados por punto y coma.
                sw.Write(IIf(row("COD_DIS").ToString <> "", row("COD_DIS").ToString, "") & ";")
                sw.Write(IIf(row("NombreEmpresa").ToString <> "", row("NombreEmpresa").ToString, "") & ";")
                sw.Write(IIf(row("CIF").ToString <> "", row("CIF").ToString, "") & ";")
                sw.Write(IIf(row("email").ToString <> "", row("email").ToString, "") & ";")
                sw.Write(IIf(row("Persona").ToString <> "", row("Persona").ToString, "") & ";")
                sw.Write(IIf(row("Cargo").ToString <> "", row("Cargo").ToString, "") & ";")
                sw.Write(IIf(row("telefono").ToString <> "", row("telefono").ToString, "") & ";")
                sw.Write(IIf(row("NIF").ToString <> "", row("NIF").ToString, "") & ";")
                ' Every line ends with the fixed values 2 and 0.
                sw.Write("2;")
                sw.Write("0" & vbNewLine)
            Next
            'Cerramos el fichero.
            sw.Close()
            MessageBox.Show("Formulario 0 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

#End Region


End Class
