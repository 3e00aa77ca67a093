''' <summary>
''' Holds a list of reading records; Lista is not initialized here, so it stays Nothing until a
''' caller assigns it.
''' </summary>
Public Class ListadoXML
    Public Property Lista As List(Of RegistroLectura)
End Class
Public Class RegistroLectura
    Public Property CUPS As String
    Public Property CodAbonado As Integer
    Public Property NombreAbonado As String
    Public Property FechaLecAct As Date
    Public Property FechaLecAnt As Date
    ''' <summary>
    ''' Per-period reading details for this record, also Nothing until assigned.
    ''' </summary>
    Public Property DetalleLecturas As List(Of Lecturas)
End Class
Public Class Lecturas
    Public Property Periodo As Integer
    Public Property LecturaAnt As Long
    Public Property LecturaAct As Long
    ''' <summary>
    ''' Kept as given; nothing here derives it from LecturaAnt and LecturaAct.
    ''' </summary>
    Public Property Consumo As Long
End Class
