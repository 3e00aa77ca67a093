' Defines three serializable data shapes. The first is a certificate request that carries an array
' of nested document entries. The second is a certified message insert that carries arrays of
' attachments and receivers. The third is the attachment type that the message insert points to.
' Each type keeps its data in private backing fields and exposes them through properties marked as
' data members. A setter writes its field and raises PropertyChanged only when the new value
' differs from the stored one, by reference for strings and arrays and by Equals for dates,
' numbers and flags. Each type also keeps an ExtensionData slot, so elements the local contract
' does not recognise survive a read-then-write round trip.
Option Strict On
Option Explicit On



''' <summary>
''' The wire name and namespace come from the DataContract attribute, not from the VB class name, so
''' renaming the class leaves the contract alone while editing Name or Namespace breaks it. The
''' Serializable attribute also lets the binary formatter handle this type; that formatter works on
''' the private fields and ignores the properties and their change checks.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DTOCertificateRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/TCNotificacionesPublic.DTO"),  _
 System.SerializableAttribute()>  _
Public Class DTOCertificateRequest
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Holds incoming elements that match no data member, so a read-modify-write pass sends them
    ''' back unchanged. NonSerialized keeps the binary formatter from writing it, so only the data
    ''' contract path fills and uses it.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets binary deserialization accept a stream that lacks this field, leaving the
    ''' field Nothing instead of failing. The same attribute on every data field below serves the
    ''' same purpose.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CIFField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private LocalizadorField As String
    
    ''' <summary>
    ''' Date is a value type, so a missing value reads as Date.MinValue (0001-01-01 00:00) and never
    ''' as Nothing; callers cannot tell "not sent" from that date.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtAltaField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtModificacionField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtUltimaModificacionField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idEstadoTicketField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idSubTipoTicketField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idTipoSolicitudField As String
    
    ''' <summary>
    ''' Holds instances of the nested document type declared further down. Nothing and a zero-length
    ''' array are different states, and both are stored and sent exactly as given.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private lstDocumentosField() As DTOCertificateRequest.DTOCertificateRecuestDocument
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private tokenField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txDatosAdicionalesField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txDatosAdicionalesExternosField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txDescripcionField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txTituloField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private uidTicketField As String
    
    ''' <summary>
    ''' A plain get and set with no change check: assigning this slot never raises PropertyChanged,
    ''' and the serializer reads and writes it directly.
    ''' </summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The data member has no explicit Name, so the wire element is the property name exactly. With
    ''' no Order set, the serializer writes members alphabetically, so renaming a property changes
    ''' both the element name and its position.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property CIF() As String
        Get
            Return Me.CIFField
        End Get
        Set
            ' The string check compares references, not text. Storing the same instance, or
            ' Nothing over Nothing, is silent. A separately built string with equal text, for
            ' example String.Concat("A", "B") over a stored "AB", counts as a change and raises
            ' the event.
            If (Object.ReferenceEquals(Me.CIFField, value) <> true) Then
                Me.CIFField = value
                ' The event fires after the field is written, so a handler that reads CIF sees the
                ' new value. The name passed is a literal that must be kept equal to the property
                ' name by hand.
                Me.RaisePropertyChanged("CIF")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Localizador() As String
        Get
            Return Me.LocalizadorField
        End Get
        Set
            If (Object.ReferenceEquals(Me.LocalizadorField, value) <> true) Then
                Me.LocalizadorField = value
                Me.RaisePropertyChanged("Localizador")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Unlike the strings, this member compares by value, as the setter below shows.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtAlta() As Date
        Get
            Return Me.dtAltaField
        End Get
        Set
            ' Date.Equals compares ticks only. Two values with the same ticks but different Kind
            ' (Utc and Local) count as equal, so no event fires and the stored value keeps its old
            ' Kind.
            If (Me.dtAltaField.Equals(value) <> true) Then
                Me.dtAltaField = value
                Me.RaisePropertyChanged("dtAlta")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtModificacion() As Date
        Get
            Return Me.dtModificacionField
        End Get
        Set
            If (Me.dtModificacionField.Equals(value) <> true) Then
                Me.dtModificacionField = value
                Me.RaisePropertyChanged("dtModificacion")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtUltimaModificacion() As Date
        Get
            Return Me.dtUltimaModificacionField
        End Get
        Set
            ' The same tick-based check applies here; setting this date does not touch dtAlta or
            ' dtModificacion, and no ordering between the three dates is enforced.
            If (Me.dtUltimaModificacionField.Equals(value) <> true) Then
                Me.dtUltimaModificacionField = value
                Me.RaisePropertyChanged("dtUltimaModificacion")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idEstadoTicket() As String
        Get
            Return Me.idEstadoTicketField
        End Get
        Set
            If (Object.ReferenceEquals(Me.idEstadoTicketField, value) <> true) Then
                Me.idEstadoTicketField = value
                Me.RaisePropertyChanged("idEstadoTicket")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idSubTipoTicket() As String
        Get
            Return Me.idSubTipoTicketField
        End Get
        Set
            If (Object.ReferenceEquals(Me.idSubTipoTicketField, value) <> true) Then
                Me.idSubTipoTicketField = value
                Me.RaisePropertyChanged("idSubTipoTicket")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idTipoSolicitud() As String
        Get
            Return Me.idTipoSolicitudField
        End Get
        Set
            If (Object.ReferenceEquals(Me.idTipoSolicitudField, value) <> true) Then
                Me.idTipoSolicitudField = value
                Me.RaisePropertyChanged("idTipoSolicitud")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Assigning a different array raises the event, but changing an element inside the current
    ''' array does not, because only the array reference is compared. To hear edits to a document,
    ''' subscribe to that document's own PropertyChanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property lstDocumentos() As DTOCertificateRequest.DTOCertificateRecuestDocument()
        Get
            Return Me.lstDocumentosField
        End Get
        Set
            If (Object.ReferenceEquals(Me.lstDocumentosField, value) <> true) Then
                Me.lstDocumentosField = value
                Me.RaisePropertyChanged("lstDocumentos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property token() As String
        Get
            Return Me.tokenField
        End Get
        Set
            ' The same reference check as the other strings; the value is stored and sent exactly
            ' as given, with no trimming or length limit.
            If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                Me.tokenField = value
                Me.RaisePropertyChanged("token")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txDatosAdicionales() As String
        Get
            Return Me.txDatosAdicionalesField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txDatosAdicionalesField, value) <> true) Then
                Me.txDatosAdicionalesField = value
                Me.RaisePropertyChanged("txDatosAdicionales")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txDatosAdicionalesExternos() As String
        Get
            Return Me.txDatosAdicionalesExternosField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txDatosAdicionalesExternosField, value) <> true) Then
                Me.txDatosAdicionalesExternosField = value
                Me.RaisePropertyChanged("txDatosAdicionalesExternos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txDescripcion() As String
        Get
            Return Me.txDescripcionField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txDescripcionField, value) <> true) Then
                Me.txDescripcionField = value
                Me.RaisePropertyChanged("txDescripcion")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txTitulo() As String
        Get
            Return Me.txTituloField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txTituloField, value) <> true) Then
                Me.txTituloField = value
                Me.RaisePropertyChanged("txTitulo")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Held as a plain String, so no format is enforced; any text, including an empty string, is
    ''' accepted.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property uidTicket() As String
        Get
            Return Me.uidTicketField
        End Get
        Set
            If (Object.ReferenceEquals(Me.uidTicketField, value) <> true) Then
                Me.uidTicketField = value
                Me.RaisePropertyChanged("uidTicket")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Handlers receive this instance as sender and the changed property's name as a string.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Shared by every setter in this class and Protected so derived types can reuse it. VB's
    ''' RaiseEvent does nothing when no handler is attached, so setters called while the serializer
    ''' fills a new instance have no visible effect.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
    
    ''' <summary>
    ''' The contract name joins the outer and inner class names with a dot, and the namespace is the
    ''' outer one, so moving this class out of DTOCertificateRequest would not by itself change the
    ''' wire name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="DTOCertificateRequest.DTOCertificateRecuestDocument", [Namespace]:="http://schemas.datacontract.org/2004/07/TCNotificacionesPublic.DTO"),  _
     System.SerializableAttribute()>  _
    Public Class DTOCertificateRecuestDocument
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idTipoDocumentoField As String
        
        ''' <summary>
        ''' Content is carried as a string; nothing here checks that it is valid Base64 or that it
        ''' matches txContentType.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private mdDocumentoBase64Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private txContentTypeField As String
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property idTipoDocumento() As String
            Get
                Return Me.idTipoDocumentoField
            End Get
            Set
                ' Reference check as in the outer class; this setter raises only this document's
                ' event, never the owning request's.
                If (Object.ReferenceEquals(Me.idTipoDocumentoField, value) <> true) Then
                    Me.idTipoDocumentoField = value
                    Me.RaisePropertyChanged("idTipoDocumento")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property mdDocumentoBase64() As String
            Get
                Return Me.mdDocumentoBase64Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.mdDocumentoBase64Field, value) <> true) Then
                    Me.mdDocumentoBase64Field = value
                    Me.RaisePropertyChanged("mdDocumentoBase64")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property txContentType() As String
            Get
                Return Me.txContentTypeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.txContentTypeField, value) <> true) Then
                    Me.txContentTypeField = value
                    Me.RaisePropertyChanged("txContentType")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' This event is separate from the outer class's event; each document instance has its own
        ''' subscribers.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Here Me is the document instance, so handlers see the document, not the owning request,
        ''' as sender.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Class

''' <summary>
''' The namespace is split across two literals joined with &amp;, which form a single constant
''' string, so edit it as a whole. This type holds message flags, a date, numeric and string
''' identifiers, subject and body text, and two arrays.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DtoInsertCertifiedMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/TcCertifiedMessagesPublic.Tc.Entities.D"& _ 
    "to"),  _
 System.SerializableAttribute()>  _
Public Class DtoInsertCertifiedMessage
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' Boolean fields default to False, so an incoming message that omits a flag reads as False for
    ''' it; there is no separate "not set" state for any of the four flags.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private blNoRequierePinField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private blRechazableField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private blRequiereFirmaField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private blRestarCreditosField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dtFechaField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idEstadoField As String
    
    ''' <summary>
    ''' A missing value reads as 0, which cannot be told apart from a 0 that was actually sent; the
    ''' same holds for idPerfil and idMensaje.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idGestorField As Integer
    
    ''' <summary>
    ''' This id is 64-bit, unlike the Integer ids around it, so it holds values beyond 2,147,483,647
    ''' that would not fit in idGestor or idPerfil.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idMensajeField As Long
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idPerfilField As Integer
    
    ''' <summary>
    ''' Element type is the attachment class defined at the end of this file.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private lstAttachmentsField() As DTContratoDocumentoRequest
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private lstReceiversField() As DtoInsertMessageReceivers
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txAsuntoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txMensajeField As String
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property blNoRequierePin() As Boolean
        Get
            Return Me.blNoRequierePinField
        End Get
        Set
            ' Boolean.Equals compares values, so setting False on a new instance, whose default is
            ' already False, raises nothing; only an actual flip notifies.
            If (Me.blNoRequierePinField.Equals(value) <> true) Then
                Me.blNoRequierePinField = value
                Me.RaisePropertyChanged("blNoRequierePin")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property blRechazable() As Boolean
        Get
            Return Me.blRechazableField
        End Get
        Set
            If (Me.blRechazableField.Equals(value) <> true) Then
                Me.blRechazableField = value
                Me.RaisePropertyChanged("blRechazable")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property blRequiereFirma() As Boolean
        Get
            Return Me.blRequiereFirmaField
        End Get
        Set
            If (Me.blRequiereFirmaField.Equals(value) <> true) Then
                Me.blRequiereFirmaField = value
                Me.RaisePropertyChanged("blRequiereFirma")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property blRestarCreditos() As Boolean
        Get
            Return Me.blRestarCreditosField
        End Get
        Set
            If (Me.blRestarCreditosField.Equals(value) <> true) Then
                Me.blRestarCreditosField = value
                Me.RaisePropertyChanged("blRestarCreditos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property dtFecha() As Date
        Get
            Return Me.dtFechaField
        End Get
        Set
            ' Same tick-only comparison as the other dates: a Kind change with equal ticks is
            ' ignored and keeps the old Kind.
            If (Me.dtFechaField.Equals(value) <> true) Then
                Me.dtFechaField = value
                Me.RaisePropertyChanged("dtFecha")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idEstado() As String
        Get
            Return Me.idEstadoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.idEstadoField, value) <> true) Then
                Me.idEstadoField = value
                Me.RaisePropertyChanged("idEstado")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idGestor() As Integer
        Get
            Return Me.idGestorField
        End Get
        Set
            ' Integer comparison: setting 5 over 5 is silent, while setting 5 over the default 0
            ' raises "idGestor" once.
            If (Me.idGestorField.Equals(value) <> true) Then
                Me.idGestorField = value
                Me.RaisePropertyChanged("idGestor")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idMensaje() As Long
        Get
            Return Me.idMensajeField
        End Get
        Set
            ' The stored Long is compared with a Long value, so the check is by number, not by
            ' reference.
            If (Me.idMensajeField.Equals(value) <> true) Then
                Me.idMensajeField = value
                Me.RaisePropertyChanged("idMensaje")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idPerfil() As Integer
        Get
            Return Me.idPerfilField
        End Get
        Set
            If (Me.idPerfilField.Equals(value) <> true) Then
                Me.idPerfilField = value
                Me.RaisePropertyChanged("idPerfil")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property lstAttachments() As DTContratoDocumentoRequest()
        Get
            Return Me.lstAttachmentsField
        End Get
        Set
            ' Only swapping in a different array notifies; adding to or replacing elements of the
            ' current array does not.
            If (Object.ReferenceEquals(Me.lstAttachmentsField, value) <> true) Then
                Me.lstAttachmentsField = value
                Me.RaisePropertyChanged("lstAttachments")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property lstReceivers() As DtoInsertMessageReceivers()
        Get
            Return Me.lstReceiversField
        End Get
        Set
            ' Same array rule as lstAttachments; each receiver element's changes are not forwarded
            ' through this class's event.
            If (Object.ReferenceEquals(Me.lstReceiversField, value) <> true) Then
                Me.lstReceiversField = value
                Me.RaisePropertyChanged("lstReceivers")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txAsunto() As String
        Get
            Return Me.txAsuntoField
        End Get
        Set
            ' Subject text is stored as given; Nothing and an empty string stay distinct.
            If (Object.ReferenceEquals(Me.txAsuntoField, value) <> true) Then
                Me.txAsuntoField = value
                Me.RaisePropertyChanged("txAsunto")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txMensaje() As String
        Get
            Return Me.txMensajeField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txMensajeField, value) <> true) Then
                Me.txMensajeField = value
                Me.RaisePropertyChanged("txMensaje")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Handlers get this message instance as sender; changes inside attachment or receiver elements
    ''' do not arrive here.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' The same pattern as the other two raisers: the event is raised only from setters, always
    ''' after the field is assigned.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Attachment shape used by DtoInsertCertifiedMessage.lstAttachments. Its namespace is also two
''' literals joined into one constant string. Nothing ties mdDocumento to mdDocumentoBase64, so
''' setting one leaves the other as it was.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DTContratoDocumentoRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/IESACSEntities.bl.entities.dto.Pr"& _ 
    "oveedores"),  _
 System.SerializableAttribute()>  _
Public Class DTContratoDocumentoRequest
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' Optional like the other fields; an absent value reads as Nothing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private codVerificacionDocumentoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private idDocumentoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private mdDocumentoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private mdDocumentoBase64Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txContentTypeField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private txNombreDocumentoField As String
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property codVerificacionDocumento() As String
        Get
            Return Me.codVerificacionDocumentoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.codVerificacionDocumentoField, value) <> true) Then
                Me.codVerificacionDocumentoField = value
                Me.RaisePropertyChanged("codVerificacionDocumento")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property idDocumento() As String
        Get
            Return Me.idDocumentoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.idDocumentoField, value) <> true) Then
                Me.idDocumentoField = value
                Me.RaisePropertyChanged("idDocumento")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property mdDocumento() As String
        Get
            Return Me.mdDocumentoField
        End Get
        Set
            ' Independent of mdDocumentoBase64; each setter raises only its own property name, so
            ' a handler watching one never hears about the other.
            If (Object.ReferenceEquals(Me.mdDocumentoField, value) <> true) Then
                Me.mdDocumentoField = value
                Me.RaisePropertyChanged("mdDocumento")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property mdDocumentoBase64() As String
        Get
            Return Me.mdDocumentoBase64Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.mdDocumentoBase64Field, value) <> true) Then
                Me.mdDocumentoBase64Field = value
                Me.RaisePropertyChanged("mdDocumentoBase64")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txContentType() As String
        Get
            Return Me.txContentTypeField
        End Get
        Set
            ' The content type is stored without checking it against either document string.
            If (Object.ReferenceEquals(Me.txContentTypeField, value) <> true) Then
                Me.txContentTypeField = value
                Me.RaisePropertyChanged("txContentType")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property txNombreDocumento() As String
        Get
            Return Me.txNombreDocumentoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.txNombreDocumentoField, value) <> true) Then
                Me.txNombreDocumentoField = value
                Me.RaisePropertyChanged("txNombreDocumento")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Separate from the message's event; a change here is not reported through the owning
    ''' DtoInsertCertifiedMessage.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Raises only on this attachment instance, with the attachment as sender, after its field has
    ''' been written.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
