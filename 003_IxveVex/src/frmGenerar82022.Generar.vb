' Builds per-user temporary table names when the form loads, then handles the generate button. The
' button checks which report boxes are ticked and validates the municipalities table. It then
' shows the date panel or the quality-zone panel, or starts background workers for B21 and C2 with
' their loading indicators.
Imports IxveVex.ConstantesCNMC
Imports IxveVex.ComprobacionesCNMC
Imports IxveVex.ConexionBD
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.ComponentModel
Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form


    Private Sub frmGenerar82022_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Appending CodigoUsuario gives each user a separate set of temporary tables, for example
        ' TmpInformacionA1 followed by the user code.
        nombretabla1 = "TmpInformacionA1" & CodigoUsuario
        nombretabla2 = "TmpInformacionA2" & CodigoUsuario
        nombretabla4 = "TmpInformacionA4" & CodigoUsuario
        nombretablaB2 = "TmpInformacionB2" & CodigoUsuario
        nombretablaB21 = "TmpInformacionB21" & CodigoUsuario
        nombretablaB3 = "TmpInformacionB3" & CodigoUsuario
        nombretabla1_1 = "TmpInformacionGEO1_1" & CodigoUsuario
        nombretabla1bis = "TmpInformacionGEO1bis" & CodigoUsuario
        nombretabla2B = "TmpInformacionGEO2B" & CodigoUsuario
        ' The C2 table name uses the GEO26 prefix rather than C2.
        nombretablaC2 = "TmpInformacionGEO26" & CodigoUsuario
    End Sub

    Private Sub btnGenerar_Click(sender As Object, e As EventArgs) Handles btnGenerar.Click
        On Error GoTo L1

        ' Returns without doing anything when none of the listed boxes is ticked.
        If chkA1.Checked = False And ChkA2.Checked = False And ChkA2.Checked = False And chkB2.Checked = False And chkB21.Checked = False And chkA4.Checked = False And chkFC2.Checked = False Then
            Exit Sub
        End If

        ' Generation stops here if the municipalities check returns False.
        If comprobarTablaMunicipios(True) = False Then
            Exit Sub
        End If

        ' The cases are tried in priority order. A1 or A4 shows the date panel even if other boxes
        ' are ticked. A2 or B2 shows the zone panel only when neither of those is ticked. B21 and
        ' C2 start only when none of the four is ticked.
        If chkA1.Checked = True Or chkA4.Checked = True Then
            pnlFechaAlta.Location = New System.Drawing.Point(205, 77)
            pnlFechaAlta.Visible = True
            pnlFechaAlta.BringToFront()
        Else
            If ChkA2.Checked = True Or chkB2.Checked = True Then

                pnlZonaCalidad.Location = New System.Drawing.Point(205, 77)
                pnlZonaCalidad.Visible = True
                pnlZonaCalidad.BringToFront()

            Else
                ' B21 and C2 are checked separately, so both workers can start together. Each
                ' worker is a fresh BackgroundWorker, and its loading indicator is shown before it
                ' starts.
                If chkB21.Checked = True Then

                    cargandob21.Visible = True
                    bgfB21 = New System.ComponentModel.BackgroundWorker

                    bgfB21.RunWorkerAsync()

                End If
                If chkFC2.Checked = True Then

                    cargandoC2.Visible = True
                    bgfC2 = New System.ComponentModel.BackgroundWorker

                    bgfC2.RunWorkerAsync()

                End If


            End If
        End If
        Exit Sub
' Any runtime error shows its description, then Resume Next continues with the statement after the
' one that failed.
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
