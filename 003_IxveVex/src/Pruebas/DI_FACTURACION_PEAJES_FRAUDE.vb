' Holds one FACTURACION object, created in the constructor and read or replaced through a
' property.
Imports System.Xml.Serialization

Namespace Pruebas
Partial Public Class DI_FACTURACION_PEAJES_FRAUDE
    Inherits Object

    Private fACTURACIONField As FACTURACION

    Public Sub New()
        MyBase.New
        ' Created here, so the getter returns Nothing only after the setter assigns Nothing.
        Me.fACTURACIONField = New FACTURACION
    End Sub

    Public Property FACTURACION() As FACTURACION
        Get
            Return Me.fACTURACIONField
        End Get
        Set
            Me.fACTURACIONField = value
        End Set
    End Property
End Class


End Namespace
