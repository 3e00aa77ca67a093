' Serves as a mutable bag of eighteen named values, all typed As Object, with no methods beyond
' the property accessors. Data enters only through the setters and leaves only through the
' getters. Each pair touches its own private field and nothing else, so properties never affect
' one another and may be used in any order. No default other than Nothing, no conversion and no
' validation is applied, which leaves type checks, null handling and consistency between fields to
' the surrounding code. Its members mirror those of the other InformacionDBANDASMLBanda classes in
' this namespace.
Namespace BOEXML
    Public Class InformacionDBANDASMLBanda_DD2

        ''' <summary>
        ''' Stays Nothing until NCLIENTES is assigned; a caller should test with Is Nothing before
        ''' converting, because converting Nothing to a numeric type yields 0 without an error.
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

        ''' <summary>
        ''' Separate from f_CON_IMPUESTOSField and f_SIN_IVAField; storing a value here has no
        ''' effect on those fields.
        ''' </summary>
        Private f_SIN_IMPUESTOSField As Object

        Private f_CON_IMPUESTOSField As Object

        Private f_ALQUILERField As Object

        Private tENSIONMAXField As Object

        Private tENSIONMINField As Object

        Private p_TOTAL_SIN_IMPUESTOSField As Object

        Private f_SIN_IVAField As Object

        Private p_SIN_IVAField As Object

        Private p_CON_IMPUESTOSField As Object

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
        ''' Get returns the same object Set received: a Decimal 10.5 stored here comes back boxed as
        ''' Object and must be converted with CDec or DirectCast(..., Decimal) to be used as the
        ''' number 10.5.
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

        ''' <summary>
        ''' Accepts any object, including one of an unexpected type such as a Date; nothing here
        ''' rejects it, so any error appears only when a reader converts it.
        ''' </summary>
        Public Property F_ALQUILER() As Object
            Get
                Return Me.f_ALQUILERField
            End Get
            Set(value As Object)
                Me.f_ALQUILERField = value
            End Set
        End Property

        ''' <summary>
        ''' No link to TENSIONMIN exists in this class; the pair is only as ordered as the caller
        ''' makes it.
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

        ''' <summary>
        ''' Overwriting is unconditional: assigning 50 after 40 leaves 50, with no record of the
        ''' earlier value.
        ''' </summary>
        Public Property P_SIN_IVA() As Object
            Get
                Return Me.p_SIN_IVAField
            End Get
            Set(value As Object)
                Me.p_SIN_IVAField = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other seventeen properties, this one has no Overridable modifier and raises no
        ''' change notification, so other code sees a new value only by reading it again.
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
