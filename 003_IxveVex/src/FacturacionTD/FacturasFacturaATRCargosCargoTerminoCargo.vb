' Represents one charge term of an ATR invoice as serializable data: a from date, a to date and
' the charge split by period. Because the type is anonymous in the schema, it only ever appears as
' a nested element and carries no type name of its own in the XML.
Imports System.Xml.Serialization

Namespace FacturacionTD

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRCargosCargoTerminoCargo

        Private fechaDesdeField As Date

        Private fechaHastaField As Date

        Private periodoField() As FacturasFacturaATRCargosCargoTerminoCargoPeriodo

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property FechaDesde() As Date
            Get
                ' Date is a value type, so the caller receives a copy and cannot change the stored
                ' date through the returned value.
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
        Public Property Periodo() As FacturasFacturaATRCargosCargoTerminoCargoPeriodo()
            Get
                ' Returns the same array instance held in the field, so replacing one of its items
                ' changes what is later serialized.
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property
    End Class

End Namespace
