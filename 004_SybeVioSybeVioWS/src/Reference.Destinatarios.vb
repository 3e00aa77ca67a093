' Defines two message contracts. DtoInsertMessageReceivers carries the fields for one receiver,
' plus an array of DTOParamsMessage name/value pairs in lstParams. Both classes use the same
' pattern: each private backing field is exposed by a DataMember property. Its setter stores the
' value and raises PropertyChanged only when the new value differs from the old one, so bound
' views refresh only on real changes. Each class also keeps an ExtensionData slot that holds
' unrecognized elements read from a message, so they can be written back out. A parent does not
' observe changes made inside its parameter items.
Imports System.ComponentModel


''' <summary>
''' DataContract sets the wire name and namespace apart from the VB class name, so renaming the
''' class leaves the contract unchanged while editing Name changes it. No member sets Order, so
''' DataContractSerializer writes members alphabetically by name. DebuggerStepThrough makes the
''' debugger step over these accessors.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DtoInsertMessageReceivers", [Namespace]:="http://schemas.datacontract.org/2004/07/TcMessagesPublic.Tc.Entities.Dto"),  _
 System.SerializableAttribute()>  _
Public Class DtoInsertMessageReceivers
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' NonSerialized makes the binary formatter path, enabled by Serializable, skip this cache of
    ''' unknown elements. The data contract serializer still fills and replays it through
    ''' ExtensionData.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets binary deserialization accept older payloads that lack this field, and
    ''' every field below carries it. A data contract deserializer does not run constructors, so
    ''' members absent from a message stay at their type defaults: Nothing for strings and arrays,
    ''' zero for the numeric ids, and the default Date.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private codServicioField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtCompletadoField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtInternoPrimarioField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtInternoSecundarioField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idDestinatarioField As Long
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idEstadoField As Short
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idMensajeField As Long
    
    ''' <summary>
    ''' This is the only Nullable field. An absent idTipoDestinatario reads as Nothing, while the
    ''' plain Integer idTipoEmisor reads as 0 in the same case, so callers cannot tell a missing
    ''' idTipoEmisor from zero.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idTipoDestinatarioField As System.Nullable(Of Integer)
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idTipoEmisorField As Integer
    
    ''' <summary>
    ''' Arrays are reference types, so the getter and setter below share the caller's array itself.
    ''' Edits made through either reference are seen by both.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private lstParamsField() As DTOParamsMessage
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txEmailField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txLogField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txMovilField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txNombreDestinatarioField As String
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property codServicio() As String
        Get
            Return Me.codServicioField
        End Get
        Set
            ' Strings are compared by reference, not by content. Assigning a distinct String
            ' instance with the same text still raises PropertyChanged, while assigning the same
            ' instance does nothing. The other String and array setters follow this rule.
            If (Object.ReferenceEquals(Me.codServicioField, value) <> true) Then
                Me.codServicioField = value
                Me.RaisePropertyChanged("codServicio")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtCompletado() As Date
        Get
            Return Me.dtCompletadoField
        End Get
        Set
            ' Date.Equals compares ticks only and ignores Kind. A value with equal ticks but a
            ' different Kind counts as unchanged, so the field keeps its old Kind and no event
            ' fires. The other Date setters behave the same way.
            If (Me.dtCompletadoField.Equals(value) <> true) Then
                Me.dtCompletadoField = value
                Me.RaisePropertyChanged("dtCompletado")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtInternoPrimario() As Date
        Get
            Return Me.dtInternoPrimarioField
        End Get
        Set
            If (Me.dtInternoPrimarioField.Equals(value) <> true) Then
                Me.dtInternoPrimarioField = value
                Me.RaisePropertyChanged("dtInternoPrimario")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtInternoSecundario() As Date
        Get
            Return Me.dtInternoSecundarioField
        End Get
        Set
            If (Me.dtInternoSecundarioField.Equals(value) <> true) Then
                Me.dtInternoSecundarioField = value
                Me.RaisePropertyChanged("dtInternoSecundario")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idDestinatario() As Long
        Get
            Return Me.idDestinatarioField
        End Get
        Set
            If (Me.idDestinatarioField.Equals(value) <> true) Then
                Me.idDestinatarioField = value
                Me.RaisePropertyChanged("idDestinatario")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idEstado() As Short
        Get
            Return Me.idEstadoField
        End Get
        Set
            If (Me.idEstadoField.Equals(value) <> true) Then
                Me.idEstadoField = value
                Me.RaisePropertyChanged("idEstado")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idMensaje() As Long
        Get
            Return Me.idMensajeField
        End Get
        Set
            If (Me.idMensajeField.Equals(value) <> true) Then
                Me.idMensajeField = value
                Me.RaisePropertyChanged("idMensaje")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idTipoDestinatario() As System.Nullable(Of Integer)
        Get
            Return Me.idTipoDestinatarioField
        End Get
        Set
            ' Nullable.Equals treats two Nothing values as equal, but Nothing and 0 as different.
            ' Changing from Nothing to 0 therefore raises the event.
            If (Me.idTipoDestinatarioField.Equals(value) <> true) Then
                Me.idTipoDestinatarioField = value
                Me.RaisePropertyChanged("idTipoDestinatario")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idTipoEmisor() As Integer
        Get
            Return Me.idTipoEmisorField
        End Get
        Set
            If (Me.idTipoEmisorField.Equals(value) <> true) Then
                Me.idTipoEmisorField = value
                Me.RaisePropertyChanged("idTipoEmisor")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property lstParams() As DTOParamsMessage()
        Get
            Return Me.lstParamsField
        End Get
        Set
            ' Only replacing the whole array raises lstParams. Changing elements in place, or
            ' editing a DTOParamsMessage inside the array, raises nothing on this object, because
            ' each item raises its own events.
            If (Object.ReferenceEquals(Me.lstParamsField, value) <> true) Then
                Me.lstParamsField = value
                Me.RaisePropertyChanged("lstParams")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txEmail() As String
        Get
            Return Me.txEmailField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txEmailField, value) <> true) Then
                Me.txEmailField = value
                Me.RaisePropertyChanged("txEmail")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txLog() As String
        Get
            Return Me.txLogField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txLogField, value) <> true) Then
                Me.txLogField = value
                Me.RaisePropertyChanged("txLog")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txMovil() As String
        Get
            Return Me.txMovilField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txMovilField, value) <> true) Then
                Me.txMovilField = value
                Me.RaisePropertyChanged("txMovil")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txNombreDestinatario() As String
        Get
            Return Me.txNombreDestinatarioField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txNombreDestinatarioField, value) <> true) Then
                Me.txNombreDestinatarioField = value
                Me.RaisePropertyChanged("txNombreDestinatario")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' This is Protected so derived classes can also send notifications. The string passed must
    ''' match the property name exactly, since bindings key on it, so a renamed property needs its
    ''' literal updated. RaiseEvent does nothing when no handler is attached, and handlers run on
    ''' the thread that called the setter.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Carries one name/value pair for the lstParams array, using the same contract namespace and
''' change-notification pattern as DtoInsertMessageReceivers. Nothing here checks that name is set
''' or unique within the array.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DTOParamsMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/TcMessagesPublic.Tc.Entities.Dto"),  _
 System.SerializableAttribute()>  _
Public Class DTOParamsMessage
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private nameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private valueField As String
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            ' As in the parent class, this setter raises no event and always overwrites the stored
            ' extension data.
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            ' Reference comparison applies here too, so an equal but separate string instance
            ' still raises the name notification.
            If (Object.ReferenceEquals(Me.nameField, value) <> true) Then
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set
            ' Inside this setter, value is the implicit setter parameter, which shadows the
            ' property of the same name, so the comparison and the assignment both use the
            ' incoming value.
            If (Object.ReferenceEquals(Me.valueField, value) <> true) Then
                Me.valueField = value
                Me.RaisePropertyChanged("value")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' The literals "name" and "value" passed here must track the property names, as in the
        ' parent class.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
