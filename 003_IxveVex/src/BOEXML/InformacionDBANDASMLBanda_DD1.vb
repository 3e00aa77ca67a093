' Groups eighteen loosely typed values into a single object so they can be set in one place and
' read in another. Each public property wraps one private Object field with a one-line getter and
' setter, with no shared state between properties and no required call order. The class performs
' no calculation. Any relation a caller expects among its entries, for instance between the
' SIN_IVA and CON_IMPUESTOS variants or between TENSIONMAX and TENSIONMIN, holds only if the
' written values already satisfy it. It repeats the member list of the DA, DB and DC classes.
Namespace BOEXML
    Public Class InformacionDBANDASMLBanda_DD1

        ''' <summary>
        ''' Defaults to Nothing, so a caller that must tell unset from zero needs a null check
        ''' before converting, since CInt(Nothing) returns 0.
        ''' </summary>
        Private nCLIENTESField As Object

        Private eNERGIAMLField As Object

        Private pOTENCIAFField As Object

        ''' <summary>
        ''' This field and fTARIFA_CON_IMPUESTOSField are written separately; the class never copies
        ''' or scales one into the other.
        ''' </summary>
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
        ''' Returns the stored object unchanged; under Option Strict On, using it in arithmetic
        ''' needs an explicit conversion such as CInt(obj.NCLIENTES), which for a stored 7 yields 7.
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

        Public Property F_ALQUILER() As Object
            Get
                Return Me.f_ALQUILERField
            End Get
            Set(value As Object)
                Me.f_ALQUILERField = value
            End Set
        End Property

        ''' <summary>
        ''' Stores any object without comparing it to TENSIONMIN: writing TENSIONMAX = 220 and
        ''' TENSIONMIN = 230 leaves both exactly as written.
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

        ''' <summary>
        ''' A written total is not updated if P_SIN_IVA or P_CON_IMPUESTOS change afterwards, so
        ''' components and total have to be set together.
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
        ''' Adding a new entry means adding both a private Object field and a matching property, as
        ''' every other member here is paired that way.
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
