''' <summary>
''' Holds a client code, year and period, filled by the constructor, in fields that any code in this
''' assembly can read or change.
''' </summary>
Public Class LiquidacionExportar
    Friend Cliente As Integer
    Friend Año As Integer
    Friend Periodo As Integer


    Public Sub New(CodCliente As Integer, AñoLiqui As Integer, PeriodoLiqui As Integer)
        Me.Cliente = CodCliente
        Me.Año = AñoLiqui
        Me.Periodo = PeriodoLiqui
    End Sub

End Class
