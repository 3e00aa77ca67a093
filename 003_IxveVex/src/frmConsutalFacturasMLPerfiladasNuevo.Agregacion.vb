' Builds a fixed-layout aggregation code from the first row of a DataTable. The code joins the
' distributor, a four-digit qualified-peaje number, a constant CUPS marker and a level-derived
' code. It then adds tariff type, key and voltage codes, which come from the normalised tariff
' name and the contracted power. Only row 0 is read.
Imports C1.Win.C1TrueDBGrid
Imports ClosedXML.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports WinSCP
Imports Ionic.Zip
Imports System.Xml
Imports System.Xml.Serialization
Imports C1.Win.C1Command
Imports DataDis
Imports SybeVio

Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

#Region "Funciones XML"

#Region "Funciones Agregacion"

    Private Function ObtenerAgregacionREE(RsAgre As DataTable, Curvas As Boolean, Distribuidora As String) As String

        Dim Cups, Qs, DenominacionSocial, EmpCualificadoPeaje As String
        Dim Potencia As Double
        Dim NombreTarifa As String

        Cups = "0"
        EmpCualificadoPeaje = "0000"
        ' A null value leaves the "0000" default, so the segment always has four characters.
        If Not IsDBNull(RsAgre.Rows(0).Item("EmpCualificadoPeaje")) Then
            EmpCualificadoPeaje = Format(RsAgre.Rows(0).Item("EmpCualificadoPeaje"), "0000")
        End If

        ' Cualificado Peaje
        Dim Nivel As Integer
        Nivel = 2
        Qs = "E0"
        If Not IsDBNull(RsAgre.Rows(0).Item("Nivel")) Then
            Nivel = RsAgre.Rows(0).Item("Nivel")
        End If

        ' Levels 8 and 10 give E2 and level 9 gives E1. Every other level gives E0, including a
        ' null level, which defaults to 2.
        Select Case Nivel
            Case 1 To 7
                Qs = "E0"
            Case 11 To 17
                Qs = "E0"
            Case 9
                Qs = "E1"
            Case 8, 10
                Qs = "E2"
            Case Else
                Qs = "E0"
        End Select

        If Not IsDBNull(RsAgre.Rows(0).Item("pckw_ab")) Then
            ' Format turns the absolute power into a string rounded to three decimals, and the
            ' assignment converts it back to Double. A null power leaves Potencia at 0, which
            ' selects the lowest-power voltage in each branch below.
            Potencia = Format(Math.Abs(RsAgre.Rows(0).Item("PCKW_AB")), "###,##0.000")
        End If
        Dim BTipoTarifa As String
        BTipoTarifa = "2A"
        Dim BClave As String

        BClave = "E1"

        Dim BTipoTension As String
        BTipoTension = "05"

        If Not IsDBNull(RsAgre.Rows(0).Item("NombreTarifa")) Then
            NombreTarifa = RsAgre.Rows(0).Item("NombreTarifa")
        End If

        NombreTarifa = Replace(NombreTarifa, ".", "")
        NombreTarifa = Replace(NombreTarifa, " ", "")
        NombreTarifa = Replace(NombreTarifa, "(AUTOCONSUMO)", "")
        ' Replace is case-sensitive here, so only upper-case N is removed before the UCase
        ' comparison. For example, "3.0A" becomes "30A".
        NombreTarifa = Replace(NombreTarifa, "N", "") 'quitar la n de 30 y 31 simplificada
        NombreTarifa = Trim(NombreTarifa)

        ' A name that matches no case keeps the defaults "2A", "E1" and "05".
        Select Case UCase(NombreTarifa)

            Case "20A"
                BTipoTarifa = "2A"
                BClave = "E1"
                BTipoTension = "05"

            Case "20DHA", "20ADH"
                BTipoTarifa = "2A"
                BClave = "E2"
                BTipoTension = "05"

            Case "21A"
                BTipoTarifa = "21"
                BClave = "E1"
                BTipoTension = "05"

            Case "21DHA", "21ADH"
                BTipoTarifa = "21"
                BClave = "E2"
                BTipoTension = "05"

            Case "20DHS", "20HDS"
                BTipoTarifa = "2A"
                BClave = "E3"
                BTipoTension = "05"

            Case "21DHS", "21HDS"
                BTipoTarifa = "21"
                BClave = "E3"
                BTipoTension = "05"

            Case "30A", "N30A"
                BTipoTarifa = "30"
                BClave = "E3"
                If Potencia > 50 Then
                    BTipoTension = "03"
                Else
                    BTipoTension = "04"
                End If

            Case "31A", "31", "N31A"
                BTipoTarifa = "31"
                BClave = "E3"
                ' The boundaries are inclusive on the upper side. A power of 15 gives "05", 16
                ' gives "04", 450 gives "03", 451 gives "02", and anything above 10000 gives "01".
                If Potencia <= 15 Then BTipoTension = "05"
                If Potencia > 15 And Potencia <= 50 Then BTipoTension = "04"
                If Potencia > 50 And Potencia <= 450 Then BTipoTension = "03"
                If Potencia > 450 And Potencia <= 10000 Then BTipoTension = "02"
                If Potencia > 10000 Then BTipoTension = "01"

            Case "61", "62", "63", "61A", "62A", "63A"
                BTipoTarifa = "6A"
                BClave = "G0"
                ' Exactly 10000 gives "01" here, whereas for 31A it gives "02".
                If Potencia >= 10000 Then
                    BTipoTension = "01"
                Else
                    BTipoTension = "02"
                End If

            Case "20TD"
                BClave = "E3"
                ' The TD names take their first two characters as the type, for example "20TD"
                ' gives "20". They keep the default voltage "05".
                BTipoTarifa = NombreTarifa.Substring(0, 2)

            Case "30TD", "61TD", "62TD", "63TD", "64TD"
                BClave = "E6"
                BTipoTarifa = NombreTarifa.Substring(0, 2)

            Case "30TDVE", "60TDVE"
                BClave = "VE"
                BTipoTarifa = NombreTarifa.Substring(0, 2)

        End Select

        ' For example, distributor D, peaje 12, level 9 and "3.0A" at 60 kW give "D" & "0012" &
        ' "0" & "E1" & "30" & "E3" & "03".
        ObtenerAgregacionREE = Distribuidora & EmpCualificadoPeaje & Cups & Qs & BTipoTarifa & BClave & BTipoTension

    End Function

#End Region

#End Region

End Class
