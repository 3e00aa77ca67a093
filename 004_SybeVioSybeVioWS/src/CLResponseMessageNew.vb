''' <summary>
''' Reply of the invoice platform's login and send operations (SybeVio.SybeVioC): a result code
''' ("0" means success) and the reply data, an XML text. The service's own contract namespace is
''' not known here; this one is shared with the SybeVioC client in stubs/SybeVio.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="CLResponseMessageNew", [Namespace]:="http://schemas.datacontract.org/2004/07/IESACSEntities.bl.entities.dto"),  _
 System.SerializableAttribute()>  _
Public Class CLResponseMessageNew
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' DataContractSerializer keeps here the reply elements this class does not declare, so they
    ''' survive a round trip. NonSerialized keeps the field out of binary serialization.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets binary deserialization of a stream without this field succeed, leaving it
    ''' Nothing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private codeField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private dataField As String
    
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
    ''' Without a Name, the element is read and written under the exact, case-sensitive property
    ''' name "code".
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property code() As String
        Get
            Return Me.codeField
        End Get
        Set
            ' ReferenceEquals compares instances, not text. An equal but separate string still
            ' raises PropertyChanged, while assigning the same instance, or Nothing over Nothing,
            ' raises nothing.
            If (Object.ReferenceEquals(Me.codeField, value) <> true) Then
                Me.codeField = value
                Me.RaisePropertyChanged("code")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property data() As String
        Get
            Return Me.dataField
        End Get
        Set
            If (Object.ReferenceEquals(Me.dataField, value) <> true) Then
                Me.dataField = value
                Me.RaisePropertyChanged("data")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Raised only from the setters of code and data, never from ExtensionData.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' RaiseEvent with no handler attached does nothing, so objects built by the serializer
        ' without listeners are unaffected.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
