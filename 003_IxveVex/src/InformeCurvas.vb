''' <summary>
''' One line of the CNMC quarterly load-curve report (CONTADORESINTEGRADOS file) built by
''' frmGenerarD1: year, month, distributor, retailer, toll code and the meter and hourly-record
''' counts, written in this order separated by ";".
''' </summary>
Public Class InformeCurvas
    Public Property Ano As Integer
    Public Property Mes As String
    Public Property Dis As String
    Public Property Com As String
    Public Property Peaje As Integer
    Public Property NumContTotal As Integer
    Public Property NumContInt As Integer
    Public Property NumCCHFact As Integer
    Public Property RegHorTotal As Integer
    Public Property RegHorEst1 As Integer
    Public Property RegHorEst2 As Integer
    Public Property RegHorEst3 As Integer
    Public Property RegHorEst4 As Integer
    Public Property RegHorEst5 As Integer
    Public Property RegHorEst6 As Integer
End Class
