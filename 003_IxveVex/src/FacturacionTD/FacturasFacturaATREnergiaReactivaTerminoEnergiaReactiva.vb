' Describes one reactive energy term of an ATR invoice as XML-mapped data, combining a start date,
' an end date and per-period entries. The serializer fills and reads it through the public
' properties, and nothing here relates the dates to each other or to the periods.
Imports System.Xml.Serialization

Namespace FacturacionTD

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATREnergiaReactivaTerminoEnergiaReactiva

        ''' <summary>
        ''' Written as xs:date, so for example a value of 15 March at 10:30 is emitted with the date
        ''' alone.
        ''' </summary>
        Private fechaDesdeField As Date

        Private fechaHastaField As Date

        Private periodoField() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaDesde() As Date
            Get
                Return Me.fechaDesdeField
            End Get
            Set
                Me.fechaDesdeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaHasta() As Date
            Get
                Return Me.fechaHastaField
            End Get
            Set
                Me.fechaHastaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
        Public Property Periodo() As FacturasFacturaATREnergiaReactivaTerminoEnergiaReactivaPeriodo()
            Get
                ' Hands back the stored array itself, so Nothing is returned when no array has
                ' been assigned.
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property
    End Class

End Namespace
