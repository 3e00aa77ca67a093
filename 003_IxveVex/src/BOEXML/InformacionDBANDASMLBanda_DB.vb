' Carries a fixed record of eighteen values between the code that fills it and the code that reads
' it, with no behaviour of its own. Every public property is a direct pass-through to a private
' Object field: Get returns the field, Set overwrites it, and neither step checks type, range or
' null. Because the fields share no logic, the SIN_IVA and CON_IMPUESTOS variants, the
' TENSIONMAX/TENSIONMIN pair and the totals are only as coherent as the values a caller writes.
' Its member set matches InformacionDBANDASMLBanda_DA field for field.
Namespace BOEXML
    Public Class InformacionDBANDASMLBanda_DB

        ''' <summary>
        ''' Starts as Nothing; reading NCLIENTES before any assignment returns Nothing rather than
        ''' zero, and a numeric conversion such as CInt turns that into 0, hiding the difference
        ''' between unset and zero.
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
        ''' F_SIN_IMPUESTOS, F_SIN_IVA and F_CON_IMPUESTOS are kept in separate fields with no
        ''' conversion between them; a value of 100 in one says nothing about what the others hold.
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

        ''' <summary>
        ''' Set replaces the previous value outright; assigning Nothing puts the entry back into the
        ''' same state as on a fresh instance.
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
        ''' The getter hands back the stored reference itself, so a mutable object assigned here is
        ''' shared with whoever assigned it rather than held as a separate copy.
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

        ''' <summary>
        ''' Not computed from P_SIN_IVA, P_CON_IMPUESTOS or any F_ entry; it holds whatever total
        ''' the caller wrote, so changing a component later does not move it.
        ''' </summary>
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
        ''' The property names, not the lower-cased Field names, form the public surface, so
        ''' renaming one changes what outside code must refer to.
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
