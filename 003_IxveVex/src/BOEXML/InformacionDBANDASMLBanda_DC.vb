' Acts as a passive holder for one record of eighteen values, each kept in a private Object field
' and reached only through a matching public read-write property. Getters and setters do nothing
' but return and overwrite their field, so the object never converts, validates, rounds or derives
' anything. Values may be assigned in any order and any number of times; the last write wins, and
' unassigned entries read as Nothing. Keeping the SIN_IVA, SIN_IMPUESTOS and CON_IMPUESTOS entries
' consistent with one another is left to the code that populates the instance.
Namespace BOEXML
    ''' <summary>
    ''' Declared Public and not NotInheritable, so it can serve as a base type, but its properties
    ''' are not Overridable, so a subclass cannot change how they store values.
    ''' </summary>
    Public Class InformacionDBANDASMLBanda_DC

        Private nCLIENTESField As Object

        Private eNERGIAMLField As Object

        Private pOTENCIAFField As Object

        Private fTARIFA_SIN_IMPUESTOSField As Object

        ''' <summary>
        ''' Typed As Object rather than a numeric type, so a Decimal 12.5 and a String "12.5" are
        ''' both accepted here and read back as the type they were stored as; code comparing them
        ''' must convert first.
        ''' </summary>
        Private fTARIFA_SIN_IVAField As Object

        Private fENERGIA_ML_SIN_IMPUESTOSField As Object

        Private fTARIFA_CON_IMPUESTOSField As Object

        Private fENERGIA_ML_SIN_IVAField As Object

        Private fENERGIA_ML_CON_IMPUESTOSField As Object

        Private f_SIN_IMPUESTOSField As Object

        Private f_CON_IMPUESTOSField As Object

        Private f_ALQUILERField As Object

        ''' <summary>
        ''' Holds only what its setter receives; no bound against TENSIONMIN is checked, and a value
        ''' stored here below TENSIONMIN is kept unchanged.
        ''' </summary>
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
        ''' Reading this property performs no arithmetic: a stored 100 comes back as 100 regardless
        ''' of what FTARIFA_CON_IMPUESTOS or FTARIFA_SIN_IVA hold.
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
        ''' Assigning Nothing here is accepted silently and makes the property indistinguishable
        ''' from one never set.
        ''' </summary>
        Public Property F_ALQUILER() As Object
            Get
                Return Me.f_ALQUILERField
            End Get
            Set(value As Object)
                Me.f_ALQUILERField = value
            End Set
        End Property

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
        ''' P_SIN_IVA and P_CON_IMPUESTOS are independent slots: writing P_SIN_IVA = 80 leaves
        ''' P_CON_IMPUESTOS at its previous value, which is Nothing on a fresh instance.
        ''' </summary>
        Public Property P_SIN_IVA() As Object
            Get
                Return Me.p_SIN_IVAField
            End Get
            Set(value As Object)
                Me.p_SIN_IVAField = value
            End Set
        End Property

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
