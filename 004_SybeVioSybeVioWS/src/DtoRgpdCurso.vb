''' <summary>
''' Data contract for one course of a contract (DtoRgpdContrato.LstCursos), in the same Name and
''' Namespace style as its neighbours: code, hours and title of the course.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="DtoRgpdCurso", [Namespace]:="http://schemas.datacontract.org/2004/07/TCPublicacionesPublic.rgpd.DTO"),  _
 System.SerializableAttribute()>  _
Public Class DtoRgpdCurso
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' DataContractSerializer stores any course elements this class does not declare here, so they
    ''' go back out unchanged. NonSerialized leaves it out of binary serialization.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' Being optional, the field stays Nothing when an older binary stream lacks it.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CodigoField As String
    
    ''' <summary>
    ''' Hours travel as text. Nothing here checks that the value is a number, so any string the
    ''' service sends is accepted.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private HorasField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TituloCursoField As String
    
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
    ''' The members carry no Order, so DataContractSerializer writes them alphabetically: Codigo,
    ''' Horas, TituloCurso.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Codigo() As String
        Get
            Return Me.CodigoField
        End Get
        Set
            ' The check is by reference, so assigning a new string with the same text still
            ' notifies listeners. Setting Nothing over Nothing does not.
            If (Object.ReferenceEquals(Me.CodigoField, value) <> true) Then
                Me.CodigoField = value
                Me.RaisePropertyChanged("Codigo")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Horas() As String
        Get
            Return Me.HorasField
        End Get
        Set
            If (Object.ReferenceEquals(Me.HorasField, value) <> true) Then
                Me.HorasField = value
                Me.RaisePropertyChanged("Horas")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property TituloCurso() As String
        Get
            Return Me.TituloCursoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.TituloCursoField, value) <> true) Then
                ' The name passed is the property's own name, so bindings to TituloCurso refresh.
                ' A renamed property would also need this literal changed.
                Me.TituloCursoField = value
                Me.RaisePropertyChanged("TituloCurso")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Only the three setters raise this event; setting ExtensionData raises nothing.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' The sender is always this course, and with no subscriber the RaiseEvent is skipped
        ' silently.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
