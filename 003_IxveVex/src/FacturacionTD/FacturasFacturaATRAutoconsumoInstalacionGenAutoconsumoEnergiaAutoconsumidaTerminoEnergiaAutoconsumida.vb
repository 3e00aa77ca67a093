' Holds one self-consumed energy term of a generation installation as XML-mapped data: a start
' date, an end date and an array of per-period entries. XmlSerializer reads and writes it through
' the three public properties, nesting it inside its parent element because the type is anonymous
' in the schema. The getters and setters only return and overwrite the fields, so there is no
' required call order.
Imports System.Xml.Serialization

Namespace FacturacionTD

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://localhost/elegibilidad")>  _
    Public Class FacturasFacturaATRAutoconsumoInstalacionGenAutoconsumoEnergiaAutoconsumidaTerminoEnergiaAutoconsumida

        ''' <summary>
        ''' Serialized as xs:date, so any time of day is dropped on output, and a value never set
        ''' goes out as 0001-01-01 because Date cannot be Nothing.
        ''' </summary>
        Private fechaDesdeField As Date

        Private fechaHastaField As Date

        ''' <summary>
        ''' Stays Nothing until a caller assigns it, and while it is Nothing no Periodo elements are
        ''' written for this term.
        ''' </summary>
        Private periodoField() As FacturasFacturaATRAutoconsumoInstalacionGenAutoconsumoEnergiaAutoconsumidaTerminoEnergiaAutoconsumidaPeriodo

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
        Public Property Periodo() As FacturasFacturaATRAutoconsumoInstalacionGenAutoconsumoEnergiaAutoconsumidaTerminoEnergiaAutoconsumidaPeriodo()
            Get
                Return Me.periodoField
            End Get
            Set
                Me.periodoField = value
            End Set
        End Property
    End Class

End Namespace
