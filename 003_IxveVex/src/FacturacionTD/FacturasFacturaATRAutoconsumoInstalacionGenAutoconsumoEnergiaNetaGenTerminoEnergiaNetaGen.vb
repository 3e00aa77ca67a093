' Models one net generated energy term of a self-consumption installation for XML exchange,
' pairing a date range with a list of per-period entries. XmlSerializer moves data in and out
' through the properties, and each setter stores its value with no checks against the others.
Imports System.Xml.Serialization

Namespace FacturacionTD

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRAutoconsumoInstalacionGenAutoconsumoEnergiaNetaGenTerminoEnergiaNetaGen

        Private fechaDesdeField As Date

        ''' <summary>
        ''' The setter accepts any date, so a FechaHasta earlier than FechaDesde is not rejected
        ''' here and is serialized as given.
        ''' </summary>
        Private fechaHastaField As Date

        ''' <summary>
        ''' Each array item is written as its own Periodo element directly under this term, with no
        ''' wrapping list element, so three items give three sibling Periodo elements.
        ''' </summary>
        Private periodoField() As FacturasFacturaATRAutoconsumoInstalacionGenAutoconsumoEnergiaNetaGenTerminoEnergiaNetaGenPeriodo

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
        Public Property Periodo() As FacturasFacturaATRAutoconsumoInstalacionGenAutoconsumoEnergiaNetaGenTerminoEnergiaNetaGenPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property
    End Class

End Namespace
