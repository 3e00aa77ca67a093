' Stores one capacitive energy term of an ATR invoice in a form XmlSerializer can read and write:
' a date range plus an array of period entries. Data flows only through the three properties,
' which hold no logic beyond keeping the value they receive.
Imports System.Xml.Serialization

Namespace FacturacionTD

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://localhost/elegibilidad")>
    Public Class FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitiva

        ''' <summary>
        ''' Has no null state, so an unset start date is serialized as 0001-01-01 rather than
        ''' omitted.
        ''' </summary>
        Private fechaDesdeField As Date

        Private fechaHastaField As Date

        Private periodoField() As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property FechaDesde() As Date
            Get
                Return Me.fechaDesdeField
            End Get
            Set(value As Date)
                Me.fechaDesdeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
        Public Property FechaHasta() As Date
            Get
                Return Me.fechaHastaField
            End Get
            Set(value As Date)
                Me.fechaHastaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Periodo")>
        Public Property Periodo() As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo()
            Get
                ' Returns the stored array itself, so changes made through it alter this term.
                Return Me.periodoField
            End Get
            Set(value As FacturasFacturaATREnergiaCapacitivaTerminoEnergiaCapacitivaPeriodo())
                ' Keeps the caller's array by reference, so changes the caller later makes to that
                ' array also appear in this term.
                Me.periodoField = value
            End Set
        End Property
    End Class

End Namespace
