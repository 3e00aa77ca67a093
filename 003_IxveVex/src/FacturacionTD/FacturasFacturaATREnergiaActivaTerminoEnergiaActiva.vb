' Carries one active energy term of an ATR invoice between objects and XML, made of a billing date
' range and its per-period breakdown. The properties are plain field wrappers, and the debugger
' steps over their bodies because of the step-through attribute on the class.
Imports System.Xml.Serialization

Namespace FacturacionTD

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATREnergiaActivaTerminoEnergiaActiva

        Private fechaDesdeField As Date

        Private fechaHastaField As Date

        Private periodoField() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo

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
                ' A time part stored here is kept in memory but lost on an XML round trip, since
                ' the element is written as a date only.
                Me.fechaHastaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>  _
        Public Property Periodo() As FacturasFacturaATREnergiaActivaTerminoEnergiaActivaPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set
                ' Assigning Nothing or an empty array both leave no Periodo elements in the output
                ' for this term.
                Me.periodoField = value
            End Set
        End Property
    End Class

End Namespace
