' Defines two serializable data-contract records exchanged through System.Runtime.Serialization.
' DtoRgpdContrato holds an Id, a NombreContrato and arrays of DtoRgpdAlumno and DtoRgpdCurso
' entries, while DtoRgpdAlumno is a flat set of String and Boolean fields. Every data member is a
' property whose setter writes a private backing field and then raises PropertyChanged, but only
' when the new value differs: by reference for strings and arrays, by value for Booleans. Both
' classes keep unrecognised XML in an ExtensionData slot, so reading an instance and writing it
' back does not drop elements the local contract lacks. No state is shared between instances, and
' the only ordering need is to subscribe to PropertyChanged before the changes a listener wants to
' see.
Option Strict On
Option Explicit On



''' <summary>
''' The Name and Namespace in DataContractAttribute, not the VB class name, set the XML element name
''' and namespace used on the wire. A payload whose root element name or namespace differs fails to
''' deserialize as this type. DebuggerStepThrough makes the debugger step over these accessors.
''' SerializableAttribute also allows formatter-based serialization of the backing fields below.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DtoRgpdContrato", [Namespace]:="http://schemas.datacontract.org/2004/07/TCPublicacionesPublic.rgpd.DTO"),  _
 System.SerializableAttribute()>  _
Public Class DtoRgpdContrato
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Holds received XML elements that no DataMember here maps to; DataContractSerializer fills it
    ''' on read and writes it back on write. NonSerialized keeps it out of formatter-based
    ''' serialization, so those extra elements are lost if an instance goes through that path
    ''' instead.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets formatter-based deserialization accept a stream that lacks this field,
    ''' leaving it at Nothing; the same holds for each backing field below. For
    ''' DataContractSerializer the property's DataMemberAttribute governs instead. With IsRequired
    ''' left at its default, a missing element there also leaves Nothing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private IdField As String
    
    ''' <summary>
    ''' Nothing when the element is absent, and an empty array when the element is present with no
    ''' items, so callers must handle both before indexing or looping.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private LstAlumnosField() As DtoRgpdAlumno
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private LstCursosField() As DtoRgpdCurso
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NombreContratoField As String
    
    ''' <summary>
    ''' Implements IExtensibleDataObject, and the serializer reads and assigns this property
    ''' directly. Browsable(false) hides it from property grids. Unlike the data members, setting it
    ''' raises no change notification.
    ''' </summary>
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    ''' <summary>
    ''' With no Name given, the element is named after the property, so renaming the property
    ''' changes the wire format. Members without an Order are written in ordinal alphabetical order:
    ''' Id, LstAlumnos, LstCursos, NombreContrato.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Id() As String
        Get
            Return Me.IdField
        End Get
        Set
            ' Compares references, not contents. Assigning a different String instance with the
            ' same characters still stores it and raises PropertyChanged, while assigning the very
            ' same instance does nothing. Going from Nothing to Nothing is a no-op; going from
            ' Nothing to any string raises.
            If (Object.ReferenceEquals(Me.IdField, value) <> true) Then
                Me.IdField = value
                Me.RaisePropertyChanged("Id")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property LstAlumnos() As DtoRgpdAlumno()
        Get
            Return Me.LstAlumnosField
        End Get
        Set
            ' The array is compared by reference, so replacing items inside the existing array, or
            ' reassigning that same array, raises no event. Only assigning a different array
            ' object notifies listeners. The field keeps the caller's array reference, so later
            ' edits the caller makes to that array show through this property.
            If (Object.ReferenceEquals(Me.LstAlumnosField, value) <> true) Then
                Me.LstAlumnosField = value
                Me.RaisePropertyChanged("LstAlumnos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property LstCursos() As DtoRgpdCurso()
        Get
            Return Me.LstCursosField
        End Get
        Set
            ' Same reference rule as LstAlumnos. For example, LstCursos(0) = other leaves
            ' listeners unaware, while LstCursos = newArray raises PropertyChanged with
            ' "LstCursos".
            If (Object.ReferenceEquals(Me.LstCursosField, value) <> true) Then
                Me.LstCursosField = value
                Me.RaisePropertyChanged("LstCursos")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property NombreContrato() As String
        Get
            Return Me.NombreContratoField
        End Get
        Set
            ' The string passed to RaisePropertyChanged must match the property name exactly.
            ' After a rename, listeners that filter by name would miss the change if the two drift
            ' apart.
            If (Object.ReferenceEquals(Me.NombreContratoField, value) <> true) Then
                Me.NombreContratoField = value
                Me.RaisePropertyChanged("NombreContrato")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Every property setter in this class raises this one event. Handlers run synchronously on the
    ''' thread that performs the assignment. Assignments made while an instance is being
    ''' deserialized reach no handler, because the new instance has none attached yet.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Each setter calls this only after updating its field, so a handler that reads the property
    ''' sees the new value. Because the method is Protected, a derived class can raise notifications
    ''' for its own properties through the same event.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so no null check is needed. A new
        ' PropertyChangedEventArgs is allocated for each change.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Follows the same wire-name and namespace rules as DtoRgpdContrato and is the element type of
''' DtoRgpdContrato.LstAlumnos. When their elements are absent, Booleans default to False and
''' Strings to Nothing.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DtoRgpdAlumno", [Namespace]:="http://schemas.datacontract.org/2004/07/TCPublicacionesPublic.rgpd.DTO"),  _
 System.SerializableAttribute()>  _
Public Class DtoRgpdAlumno
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Plays the same role as in DtoRgpdContrato: it keeps elements this contract does not know and
    ''' is excluded from formatter-based serialization.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' The Boolean flags have no third state. A missing element and an explicit false both end up
    ''' False, so a reader cannot tell "not sent" from "sent as false".
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_categoria_1Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_categoria_2Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_categoria_3Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_categoria_4Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_categoria_5Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_1Field As Boolean
    
    ''' <summary>
    ''' Fields appear in ordinal name order, which is also the order DataContractSerializer writes
    ''' and expects on read. Alm01_estudios_10 sorts before Alm01_estudios_2: after the shared
    ''' prefix, "1" is compared with "2", and 1 &lt; 2 decides it. A sender that emits _2 before _10
    ''' may have the out-of-place element skipped on read.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_10Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_2Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_3Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_4Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_5Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_6Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_7Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_8Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_estudios_9Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_1Field As Boolean
    
    ''' <summary>
    ''' The same ordering rule applies: Alm01_grupo_10 and Alm01_grupo_11 come before Alm01_grupo_2,
    ''' so the sequence is not numeric. Reordering fields in source has no effect on the wire; only
    ''' the names decide the order.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_10Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_11Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_2Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_3Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_4Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_5Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_6Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_7Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_8Field As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm01_grupo_9Field As Boolean
    
    ''' <summary>
    ''' Alm30Dias and Alm60Dias are independent Booleans. Nothing here stops both from being True at
    ''' once or keeps either in step with the other.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm30DiasField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Alm60DiasField As Boolean
    
    ''' <summary>
    ''' Every String member starts as Nothing and accepts any text, including an empty string. This
    ''' class does no trimming, length check or format validation.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmApellido1Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmApellido2Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmAutorizDNIField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmAutorizNombreField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmAutorizRepresField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmAutorizRepresCIFField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmDiscapacitadoField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmDniField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmEmailField As String
    
    ''' <summary>
    ''' Held as a String rather than a date type, so no parsing or culture conversion happens here.
    ''' The sender's text is kept exactly as received, and callers must interpret it.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmFechaNacField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmMovilField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmNombreField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmPuestoTrField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmSegSocialField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmVictimaTField As Boolean
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AlmVictimaVField As Boolean
    
    <Global.System.ComponentModel.BrowsableAttribute(false)>  _
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Boolean properties compare by value with Equals. Assigning the value already held, such as
    ''' False on a new instance, raises no event.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_categoria_1() As Boolean
        Get
            Return Me.Alm01_categoria_1Field
        End Get
        Set
            ' Starting from False, setting True stores it and raises "Alm01_categoria_1". Setting
            ' True again leaves the field alone and stays silent. Setting False then raises again.
            If (Me.Alm01_categoria_1Field.Equals(value) <> true) Then
                Me.Alm01_categoria_1Field = value
                Me.RaisePropertyChanged("Alm01_categoria_1")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_categoria_2() As Boolean
        Get
            Return Me.Alm01_categoria_2Field
        End Get
        Set
            If (Me.Alm01_categoria_2Field.Equals(value) <> true) Then
                Me.Alm01_categoria_2Field = value
                Me.RaisePropertyChanged("Alm01_categoria_2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_categoria_3() As Boolean
        Get
            Return Me.Alm01_categoria_3Field
        End Get
        Set
            If (Me.Alm01_categoria_3Field.Equals(value) <> true) Then
                Me.Alm01_categoria_3Field = value
                Me.RaisePropertyChanged("Alm01_categoria_3")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_categoria_4() As Boolean
        Get
            Return Me.Alm01_categoria_4Field
        End Get
        Set
            If (Me.Alm01_categoria_4Field.Equals(value) <> true) Then
                Me.Alm01_categoria_4Field = value
                Me.RaisePropertyChanged("Alm01_categoria_4")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_categoria_5() As Boolean
        Get
            Return Me.Alm01_categoria_5Field
        End Get
        Set
            If (Me.Alm01_categoria_5Field.Equals(value) <> true) Then
                Me.Alm01_categoria_5Field = value
                Me.RaisePropertyChanged("Alm01_categoria_5")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_1() As Boolean
        Get
            Return Me.Alm01_estudios_1Field
        End Get
        Set
            If (Me.Alm01_estudios_1Field.Equals(value) <> true) Then
                Me.Alm01_estudios_1Field = value
                Me.RaisePropertyChanged("Alm01_estudios_1")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The element name comes straight from the property name. Renaming it, for instance to pad the
    ''' number, would change both the name and its sort position on the wire.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_10() As Boolean
        Get
            Return Me.Alm01_estudios_10Field
        End Get
        Set
            If (Me.Alm01_estudios_10Field.Equals(value) <> true) Then
                Me.Alm01_estudios_10Field = value
                Me.RaisePropertyChanged("Alm01_estudios_10")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_2() As Boolean
        Get
            Return Me.Alm01_estudios_2Field
        End Get
        Set
            If (Me.Alm01_estudios_2Field.Equals(value) <> true) Then
                Me.Alm01_estudios_2Field = value
                Me.RaisePropertyChanged("Alm01_estudios_2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_3() As Boolean
        Get
            Return Me.Alm01_estudios_3Field
        End Get
        Set
            If (Me.Alm01_estudios_3Field.Equals(value) <> true) Then
                Me.Alm01_estudios_3Field = value
                Me.RaisePropertyChanged("Alm01_estudios_3")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_4() As Boolean
        Get
            Return Me.Alm01_estudios_4Field
        End Get
        Set
            If (Me.Alm01_estudios_4Field.Equals(value) <> true) Then
                Me.Alm01_estudios_4Field = value
                Me.RaisePropertyChanged("Alm01_estudios_4")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_5() As Boolean
        Get
            Return Me.Alm01_estudios_5Field
        End Get
        Set
            If (Me.Alm01_estudios_5Field.Equals(value) <> true) Then
                Me.Alm01_estudios_5Field = value
                Me.RaisePropertyChanged("Alm01_estudios_5")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_6() As Boolean
        Get
            Return Me.Alm01_estudios_6Field
        End Get
        Set
            If (Me.Alm01_estudios_6Field.Equals(value) <> true) Then
                Me.Alm01_estudios_6Field = value
                Me.RaisePropertyChanged("Alm01_estudios_6")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_7() As Boolean
        Get
            Return Me.Alm01_estudios_7Field
        End Get
        Set
            If (Me.Alm01_estudios_7Field.Equals(value) <> true) Then
                Me.Alm01_estudios_7Field = value
                Me.RaisePropertyChanged("Alm01_estudios_7")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_8() As Boolean
        Get
            Return Me.Alm01_estudios_8Field
        End Get
        Set
            If (Me.Alm01_estudios_8Field.Equals(value) <> true) Then
                Me.Alm01_estudios_8Field = value
                Me.RaisePropertyChanged("Alm01_estudios_8")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_estudios_9() As Boolean
        Get
            Return Me.Alm01_estudios_9Field
        End Get
        Set
            If (Me.Alm01_estudios_9Field.Equals(value) <> true) Then
                Me.Alm01_estudios_9Field = value
                Me.RaisePropertyChanged("Alm01_estudios_9")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_1() As Boolean
        Get
            Return Me.Alm01_grupo_1Field
        End Get
        Set
            If (Me.Alm01_grupo_1Field.Equals(value) <> true) Then
                Me.Alm01_grupo_1Field = value
                Me.RaisePropertyChanged("Alm01_grupo_1")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Sits between Alm01_grupo_1 and Alm01_grupo_11 in both source order and serialized order.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_10() As Boolean
        Get
            Return Me.Alm01_grupo_10Field
        End Get
        Set
            If (Me.Alm01_grupo_10Field.Equals(value) <> true) Then
                Me.Alm01_grupo_10Field = value
                Me.RaisePropertyChanged("Alm01_grupo_10")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_11() As Boolean
        Get
            Return Me.Alm01_grupo_11Field
        End Get
        Set
            If (Me.Alm01_grupo_11Field.Equals(value) <> true) Then
                Me.Alm01_grupo_11Field = value
                Me.RaisePropertyChanged("Alm01_grupo_11")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_2() As Boolean
        Get
            Return Me.Alm01_grupo_2Field
        End Get
        Set
            If (Me.Alm01_grupo_2Field.Equals(value) <> true) Then
                Me.Alm01_grupo_2Field = value
                Me.RaisePropertyChanged("Alm01_grupo_2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_3() As Boolean
        Get
            Return Me.Alm01_grupo_3Field
        End Get
        Set
            If (Me.Alm01_grupo_3Field.Equals(value) <> true) Then
                Me.Alm01_grupo_3Field = value
                Me.RaisePropertyChanged("Alm01_grupo_3")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_4() As Boolean
        Get
            Return Me.Alm01_grupo_4Field
        End Get
        Set
            If (Me.Alm01_grupo_4Field.Equals(value) <> true) Then
                Me.Alm01_grupo_4Field = value
                Me.RaisePropertyChanged("Alm01_grupo_4")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_5() As Boolean
        Get
            Return Me.Alm01_grupo_5Field
        End Get
        Set
            If (Me.Alm01_grupo_5Field.Equals(value) <> true) Then
                Me.Alm01_grupo_5Field = value
                Me.RaisePropertyChanged("Alm01_grupo_5")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_6() As Boolean
        Get
            Return Me.Alm01_grupo_6Field
        End Get
        Set
            If (Me.Alm01_grupo_6Field.Equals(value) <> true) Then
                Me.Alm01_grupo_6Field = value
                Me.RaisePropertyChanged("Alm01_grupo_6")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_7() As Boolean
        Get
            Return Me.Alm01_grupo_7Field
        End Get
        Set
            If (Me.Alm01_grupo_7Field.Equals(value) <> true) Then
                Me.Alm01_grupo_7Field = value
                Me.RaisePropertyChanged("Alm01_grupo_7")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_8() As Boolean
        Get
            Return Me.Alm01_grupo_8Field
        End Get
        Set
            If (Me.Alm01_grupo_8Field.Equals(value) <> true) Then
                Me.Alm01_grupo_8Field = value
                Me.RaisePropertyChanged("Alm01_grupo_8")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm01_grupo_9() As Boolean
        Get
            Return Me.Alm01_grupo_9Field
        End Get
        Set
            If (Me.Alm01_grupo_9Field.Equals(value) <> true) Then
                Me.Alm01_grupo_9Field = value
                Me.RaisePropertyChanged("Alm01_grupo_9")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm30Dias() As Boolean
        Get
            Return Me.Alm30DiasField
        End Get
        Set
            ' If Alm30Dias is True, a listener sees nothing when a form writes True back. It sees
            ' one "Alm30Dias" notification when False is written.
            If (Me.Alm30DiasField.Equals(value) <> true) Then
                Me.Alm30DiasField = value
                Me.RaisePropertyChanged("Alm30Dias")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Alm60Dias() As Boolean
        Get
            Return Me.Alm60DiasField
        End Get
        Set
            If (Me.Alm60DiasField.Equals(value) <> true) Then
                Me.Alm60DiasField = value
                Me.RaisePropertyChanged("Alm60Dias")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmApellido1() As String
        Get
            Return Me.AlmApellido1Field
        End Get
        Set
            ' Strings use reference comparison as in DtoRgpdContrato.Id. A freshly built "X"
            ' assigned over an existing "X" from another source still raises, whereas Nothing over
            ' Nothing does not.
            If (Object.ReferenceEquals(Me.AlmApellido1Field, value) <> true) Then
                Me.AlmApellido1Field = value
                Me.RaisePropertyChanged("AlmApellido1")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmApellido2() As String
        Get
            Return Me.AlmApellido2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmApellido2Field, value) <> true) Then
                Me.AlmApellido2Field = value
                Me.RaisePropertyChanged("AlmApellido2")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmAutorizDNI() As String
        Get
            Return Me.AlmAutorizDNIField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmAutorizDNIField, value) <> true) Then
                Me.AlmAutorizDNIField = value
                Me.RaisePropertyChanged("AlmAutorizDNI")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmAutorizNombre() As String
        Get
            Return Me.AlmAutorizNombreField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmAutorizNombreField, value) <> true) Then
                Me.AlmAutorizNombreField = value
                Me.RaisePropertyChanged("AlmAutorizNombre")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmAutorizRepres() As String
        Get
            Return Me.AlmAutorizRepresField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmAutorizRepresField, value) <> true) Then
                Me.AlmAutorizRepresField = value
                Me.RaisePropertyChanged("AlmAutorizRepres")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmAutorizRepresCIF() As String
        Get
            Return Me.AlmAutorizRepresCIFField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmAutorizRepresCIFField, value) <> true) Then
                Me.AlmAutorizRepresCIFField = value
                Me.RaisePropertyChanged("AlmAutorizRepresCIF")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmDiscapacitado() As Boolean
        Get
            Return Me.AlmDiscapacitadoField
        End Get
        Set
            ' Uses value comparison like the other Booleans, so the event is raised once for each
            ' actual flip between True and False.
            If (Me.AlmDiscapacitadoField.Equals(value) <> true) Then
                Me.AlmDiscapacitadoField = value
                Me.RaisePropertyChanged("AlmDiscapacitado")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmDni() As String
        Get
            Return Me.AlmDniField
        End Get
        Set
            ' No normalisation happens here. Two values that differ only in case or spacing are
            ' stored and reported as different.
            If (Object.ReferenceEquals(Me.AlmDniField, value) <> true) Then
                Me.AlmDniField = value
                Me.RaisePropertyChanged("AlmDni")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmEmail() As String
        Get
            Return Me.AlmEmailField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmEmailField, value) <> true) Then
                Me.AlmEmailField = value
                Me.RaisePropertyChanged("AlmEmail")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmFechaNac() As String
        Get
            Return Me.AlmFechaNacField
        End Get
        Set
            ' An empty string and Nothing are different references, so switching between them
            ' raises PropertyChanged even though both may look blank to a user.
            If (Object.ReferenceEquals(Me.AlmFechaNacField, value) <> true) Then
                Me.AlmFechaNacField = value
                Me.RaisePropertyChanged("AlmFechaNac")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmMovil() As String
        Get
            Return Me.AlmMovilField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmMovilField, value) <> true) Then
                Me.AlmMovilField = value
                Me.RaisePropertyChanged("AlmMovil")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmNombre() As String
        Get
            Return Me.AlmNombreField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmNombreField, value) <> true) Then
                Me.AlmNombreField = value
                Me.RaisePropertyChanged("AlmNombre")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmPuestoTr() As String
        Get
            Return Me.AlmPuestoTrField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmPuestoTrField, value) <> true) Then
                Me.AlmPuestoTrField = value
                Me.RaisePropertyChanged("AlmPuestoTr")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmSegSocial() As String
        Get
            Return Me.AlmSegSocialField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AlmSegSocialField, value) <> true) Then
                Me.AlmSegSocialField = value
                Me.RaisePropertyChanged("AlmSegSocial")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmVictimaT() As Boolean
        Get
            Return Me.AlmVictimaTField
        End Get
        Set
            ' AlmVictimaT and AlmVictimaV are separate flags. Each raises its own notification,
            ' and setting one never touches the other.
            If (Me.AlmVictimaTField.Equals(value) <> true) Then
                Me.AlmVictimaTField = value
                Me.RaisePropertyChanged("AlmVictimaT")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AlmVictimaV() As Boolean
        Get
            Return Me.AlmVictimaVField
        End Get
        Set
            If (Me.AlmVictimaVField.Equals(value) <> true) Then
                Me.AlmVictimaVField = value
                Me.RaisePropertyChanged("AlmVictimaV")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Follows the same event pattern as DtoRgpdContrato. Each instance has its own handler list,
    ''' so a change to a DtoRgpdAlumno inside LstAlumnos does not notify listeners of the containing
    ''' DtoRgpdContrato.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Each setter calls this only after assigning the backing field, so handlers read the new
    ''' value. The name argument must match the property exactly for listeners that filter by name.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
