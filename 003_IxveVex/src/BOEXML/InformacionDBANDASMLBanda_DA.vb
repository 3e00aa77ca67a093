' Holds one set of values as a plain data container: eighteen private fields typed As Object, each
' exposed through a public read-write property that returns or stores the value without
' conversion, validation or side effects. No member computes anything from another. Related
' entries, such as the SIN_IVA, SIN_IMPUESTOS and CON_IMPUESTOS variants or TENSIONMAX and
' TENSIONMIN, stay consistent only if the code filling the object keeps them so. Properties can be
' set and read in any order, and any property never set reads back as Nothing.
Namespace BOEXML
    ''' <summary>
    ''' Only the implicit parameterless constructor exists, so a New instance starts with every
    ''' field at Nothing, and callers must treat Nothing as the not-yet-filled state.
    ''' </summary>
    Public Class InformacionDBANDASMLBanda_DA

        ''' <summary>
        ''' Each backing field is As Object, so an Integer, Decimal, String or Nothing is accepted
        ''' alike; a value type assigned here is boxed, and its original type is what a later cast
        ''' has to match or convert from.
        ''' </summary>
        Private nCLIENTESField As Object

        Private eNERGIAMLField As Object

        Private pOTENCIAFField As Object

        Private fTARIFA_SIN_IMPUESTOSField As Object

        Private fTARIFA_SIN_IVAField As Object

        Private fENERGIA_ML_SIN_IMPUESTOSField As Object

        Private fTARIFA_CON_IMPUESTOSField As Object

        Private fENERGIA_ML_SIN_IVAField As Object

        Private fENERGIA_ML_CON_IMPUESTOSField As Object

        Private f_SIN_IMPUESTOSField As Object

        Private f_CON_IMPUESTOSField As Object

        Private f_ALQUILERField As Object

        Private tENSIONMAXField As Object

        Private tENSIONMINField As Object

        Private p_TOTAL_SIN_IMPUESTOSField As Object

        Private f_SIN_IVAField As Object

        Private p_SIN_IVAField As Object

        Private p_CON_IMPUESTOSField As Object

        ''' <summary>
        ''' Readers get back exactly what was stored and must convert it themselves: after NCLIENTES
        ''' = 12, CInt(NCLIENTES) yields 12, while a stored String such as "abc" makes the same CInt
        ''' throw InvalidCastException.
        ''' </summary>
        Public Property NCLIENTES() As Object
            Get
                Return Me.nCLIENTESField
            End Get
            Set(value As Object)
                Me.nCLIENTESField = value
            End Set
        End Property

        Public Property ENERGIAML() As Object
            Get
                Return Me.eNERGIAMLField
            End Get
            Set(value As Object)
                Me.eNERGIAMLField = value
            End Set
        End Property

        Public Property POTENCIAF() As Object
            Get
                Return Me.pOTENCIAFField
            End Get
            Set(value As Object)
                Me.pOTENCIAFField = value
            End Set
        End Property

        ''' <summary>
        ''' FTARIFA_SIN_IMPUESTOS, FTARIFA_SIN_IVA and FTARIFA_CON_IMPUESTOS are three separate
        ''' fields; setting one leaves the other two untouched, so any arithmetic link between them
        ''' is up to the filling code.
        ''' </summary>
        Public Property FTARIFA_SIN_IMPUESTOS() As Object
            Get
                Return Me.fTARIFA_SIN_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.fTARIFA_SIN_IMPUESTOSField = value
            End Set
        End Property

        Public Property FTARIFA_SIN_IVA() As Object
            Get
                Return Me.fTARIFA_SIN_IVAField
            End Get
            Set(value As Object)
                Me.fTARIFA_SIN_IVAField = value
            End Set
        End Property

        Public Property FENERGIA_ML_SIN_IMPUESTOS() As Object
            Get
                Return Me.fENERGIA_ML_SIN_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.fENERGIA_ML_SIN_IMPUESTOSField = value
            End Set
        End Property

        Public Property FTARIFA_CON_IMPUESTOS() As Object
            Get
                Return Me.fTARIFA_CON_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.fTARIFA_CON_IMPUESTOSField = value
            End Set
        End Property

        Public Property FENERGIA_ML_SIN_IVA() As Object
            Get
                Return Me.fENERGIA_ML_SIN_IVAField
            End Get
            Set(value As Object)
                Me.fENERGIA_ML_SIN_IVAField = value
            End Set
        End Property

        Public Property FENERGIA_ML_CON_IMPUESTOS() As Object
            Get
                Return Me.fENERGIA_ML_CON_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.fENERGIA_ML_CON_IMPUESTOSField = value
            End Set
        End Property

        Public Property F_SIN_IMPUESTOS() As Object
            Get
                Return Me.f_SIN_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.f_SIN_IMPUESTOSField = value
            End Set
        End Property

        Public Property F_CON_IMPUESTOS() As Object
            Get
                Return Me.f_CON_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.f_CON_IMPUESTOSField = value
            End Set
        End Property

        Public Property F_ALQUILER() As Object
            Get
                Return Me.f_ALQUILERField
            End Get
            Set(value As Object)
                Me.f_ALQUILERField = value
            End Set
        End Property

        ''' <summary>
        ''' TENSIONMAX and TENSIONMIN are stored independently with no comparison, so a caller that
        ''' relies on the maximum being at least the minimum has to check that itself.
        ''' </summary>
        Public Property TENSIONMAX() As Object
            Get
                Return Me.tENSIONMAXField
            End Get
            Set(value As Object)
                Me.tENSIONMAXField = value
            End Set
        End Property

        Public Property TENSIONMIN() As Object
            Get
                Return Me.tENSIONMINField
            End Get
            Set(value As Object)
                Me.tENSIONMINField = value
            End Set
        End Property

        Public Property P_TOTAL_SIN_IMPUESTOS() As Object
            Get
                Return Me.p_TOTAL_SIN_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.p_TOTAL_SIN_IMPUESTOSField = value
            End Set
        End Property

        Public Property F_SIN_IVA() As Object
            Get
                Return Me.f_SIN_IVAField
            End Get
            Set(value As Object)
                Me.f_SIN_IVAField = value
            End Set
        End Property

        Public Property P_SIN_IVA() As Object
            Get
                Return Me.p_SIN_IVAField
            End Get
            Set(value As Object)
                Me.p_SIN_IVAField = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other properties it stores the value as given, and P_TOTAL_SIN_IMPUESTOS is not
        ''' summed from the other P_ or F_ entries anywhere in this class.
        ''' </summary>
        Public Property P_CON_IMPUESTOS() As Object
            Get
                Return Me.p_CON_IMPUESTOSField
            End Get
            Set(value As Object)
                Me.p_CON_IMPUESTOSField = value
            End Set
        End Property

    End Class
End Namespace
