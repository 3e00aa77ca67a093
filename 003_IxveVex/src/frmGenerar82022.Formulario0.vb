' Builds a semicolon-separated text export from the EMPRESA table, with one line per row: eight
' fields from the query followed by the fixed values 2 and 0. The file name combines the value
' returned by CodigoEmpR1 with the previous year, and the file is written under
' Datos.AppPath(True). Any exception ends the run with its message shown in a dialog.
Imports System.Data.SqlClient
Imports System.IO


Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

    Private Sub Formulario0()

        Try

            Dim oficio, sql As String

            oficio = CodigoEmpR1(Datos.CodigoEmpresa)

            ' The loop reads columns by these aliases; Persona, Cargo and NIF are empty literals,
            ' so those fields come out blank.
            sql = "select oficio as COD_DIS, NombreEmpresa, NIF as CIF, email, '' as Persona, '' as Cargo, tel as telefono, '' as NIF,* from EMPRESA "
            Dim sqlComand As New SqlCommand(sql, Datos.db)
            Dim adp As New SqlDataAdapter(sqlComand)
            Dim table As New DataTable
            adp.Fill(table)

            ' Returns before any file is opened, so an empty table leaves an earlier export
            ' untouched.
            If table.Rows.Count = 0 Then MsgBox("Formulario 0 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation) : Exit Sub

            Dim writer As StreamWriter
            'ABRIMOS ARCHIVO
            writer = New StreamWriter(Datos.AppPath(True) & "\CIR4_2015_0_" & oficio & "_" & Now.Year - 1 & ".txt", False)

            For Each rw As DataRow In table.Rows

                ' A null value becomes empty text through ToString, so each field writes its text
                ' or nothing, then a semicolon.
                writer.Write(IIf(rw.Item("COD_DIS").ToString <> "", rw.Item("COD_DIS").ToString, "") & ";")
                writer.Write(IIf(rw.Item("NombreEmpresa").ToString <> "", rw.Item("NombreEmpresa").ToString, "") & ";")
                writer.Write(IIf(rw.Item("CIF").ToString <> "", rw.Item("CIF").ToString, "") & ";")
                writer.Write(IIf(rw.Item("email").ToString <> "", rw.Item("email").ToString, "") & ";")
                writer.Write(IIf(rw.Item("Persona").ToString <> "", rw.Item("Persona").ToString, "") & ";")
                writer.Write(IIf(rw.Item("Cargo").ToString <> "", rw.Item("Cargo").ToString, "") & ";")
                writer.Write(IIf(rw.Item("telefono").ToString <> "", rw.Item("telefono").ToString, "") & ";")
                writer.Write(IIf(rw.Item("NIF").ToString <> "", rw.Item("NIF").ToString, "") & ";")

                ' Every line ends with the constants 2 and 0.
                writer.Write("2;")

                writer.Write("0" & vbNewLine)

            Next


            writer.Close()

            MessageBox.Show("Formulario 0 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub


End Class
