' XML-serializable model of a message with one header and a list of data groups, each group
' holding five separate lists of detail records. The `XmlSerializer` attributes decide the shape.
' The outer list is written inside a wrapper element, with one `DatosSolicitudes` element per
' item. The detail lists are written as repeated sibling elements with no wrapper. Constructors
' create every list up front, so callers can add items without null checks. Counts are stored as
' strings, while the `TM` fields are `Double` and must hold numeric text to deserialize.
Imports System.Xml.Serialization

Namespace Global.IxveVex
''' <summary>
''' Root object; its public parameterless constructor is what `XmlSerializer` needs to build it when
''' reading.
''' </summary>
Public Class MensajeSolicitudesRealizadas
    Public Sub New()
        ' Both members start non-null, so a freshly built message serializes an empty header and
        ' an empty wrapper instead of omitting them.
        Me.SolicitudesRealizadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudes)
        Me.Cabecera = New MensajeSolicitudesRealizadasCabecera
    End Sub

    Public Property Cabecera As MensajeSolicitudesRealizadasCabecera

    ''' <summary>
    ''' `IsNullable` False means a null entry in the list is skipped on write rather than emitted
    ''' with `xsi:nil`.
    ''' </summary>
    <XmlArrayItem("DatosSolicitudes", IsNullable:=False)>
    Public Property SolicitudesRealizadas As List(Of MensajeSolicitudesRealizadasDatosSolicitudes)

End Class
Public Class MensajeSolicitudesRealizadasCabecera
    Public Property CodigoAgente As String

    Public Property TipoMercado As MensajeSolicitudesRealizadasCabeceraTipoMercado

    Public Property TipoAgente As MensajeSolicitudesRealizadasCabeceraTipoAgente

    Public Property Periodo As String
End Class
Public Class MensajeSolicitudesRealizadasDatosSolicitudes
    Public Sub New()
        ' Pre-creating all five lists keeps them usable even when the XML contains none of these
        ' elements.
        Me.DetalleActivadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
        Me.DetallePdteActivacion = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
        Me.DetalleRechazadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)
        Me.DetalleAceptadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        Me.DetallePendientesRespuesta = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
    End Sub
    Public Property Provincia As String

    Public Property Distribuidor As String

    Public Property Comer_entrante As String

    Public Property Comer_saliente As String

    Public Property TipoCambio As String

    Public Property TipoPunto As String

    Public Property TarifaATR As String

    Public Property TotalSolicitudesEnviadas As String

    Public Property SolicitudesAnuladas As String

    Public Property Reposiciones As String

    Public Property ClientesSalientes As String

    Public Property NumImpagados As String

    ''' <summary>
    ''' Without a wrapper, an empty list produces no element at all, and reading collects every
    ''' matching sibling into this list in document order.
    ''' </summary>
    <XmlElement("DetallePendientesRespuesta")>
    Public Property DetallePendientesRespuesta As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)

    <XmlElement("DetalleAceptadas")>
    Public Property DetalleAceptadas As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)

    <XmlElement("DetalleRechazadas")>
    Public Property DetalleRechazadas As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)

    <XmlElement("DetallePdteActivacion")>
    Public Property DetallePdteActivacion As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)

    <XmlElement("DetalleActivadas")>
    Public Property DetalleActivadas As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)

End Class
Public Class MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta
    Public Property TipoRetraso As String

    Public Property NumSolicitudesPendientes As String

End Class
Public Class MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas
    Public Property TipoRetraso As String

    ''' <summary>
    ''' Being `Double`, this value is written in invariant culture format, and an empty or
    ''' non-numeric element makes deserialization throw.
    ''' </summary>
    Public Property TMSolicitudesAceptadas As Double

    Public Property NumSolicitudesAceptadas As String

End Class
Public Class MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas
    Public Property TipoRetraso As String

    Public Property TMSolicitudesRechazadas As Double

    Public Property MotivoRechazo As String

    Public Property NumSolicitudesRechazadas As String

End Class
Public Class MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion
    Public Property TipoRetraso As String

    Public Property NumIncidencias As String

    Public Property NumSolicitudesPdteActivacion As String

End Class
Public Class MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas
    Public Property TipoRetraso As String

    Public Property TMActivacion As Double

    Public Property NumIncidencias As String

    Public Property NumSolicitudesActivadas As String

End Class
End Namespace
