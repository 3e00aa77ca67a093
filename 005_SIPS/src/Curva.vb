''' <summary>
''' Holds one curve row: text fields for puntoFrontera, CUPS, tipoMedida, fecha and cualifizador,
''' plus 25 optional numeric readings p1 to p25. GetPropertiesValues builds on GetProperties, so a
''' caller can fetch the property list and a value array without naming each property.
''' </summary>
Public Class Curva


    Public Property puntoFrontera As String
    Public Property CUPS As String
    Public Property tipoMedida As String
    Public Property fecha As String
    Public Property cualifizador As String
    ''' <summary>
    ''' Each reading is nullable, so an absent value stays Nothing instead of becoming 0.
    ''' </summary>
    Public Property p1 As Nullable(Of Double)
    Public Property p2 As Nullable(Of Double)
    Public Property p3 As Nullable(Of Double)
    Public Property p4 As Nullable(Of Double)
    Public Property p5 As Nullable(Of Double)
    Public Property p6 As Nullable(Of Double)
    Public Property p7 As Nullable(Of Double)
    Public Property p8 As Nullable(Of Double)
    Public Property p9 As Nullable(Of Double)
    Public Property p10 As Nullable(Of Double)
    Public Property p11 As Nullable(Of Double)
    Public Property p12 As Nullable(Of Double)
    Public Property p13 As Nullable(Of Double)
    Public Property p14 As Nullable(Of Double)
    Public Property p15 As Nullable(Of Double)
    Public Property p16 As Nullable(Of Double)
    Public Property p17 As Nullable(Of Double)
    Public Property p18 As Nullable(Of Double)
    Public Property p19 As Nullable(Of Double)
    Public Property p20 As Nullable(Of Double)
    Public Property p21 As Nullable(Of Double)
    Public Property p22 As Nullable(Of Double)
    Public Property p23 As Nullable(Of Double)
    Public Property p24 As Nullable(Of Double)
    Public Property p25 As Nullable(Of Double)

    Public Function GetProperties() As System.Reflection.PropertyInfo()
        Dim oType As Type = Me.GetType
        ' The class declares only public instance properties. The Static and FlattenHierarchy
        ' flags would also pick up public shared properties, including inherited ones, if any
        ' existed.
        Return oType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.FlattenHierarchy)
    End Function

    Public Function GetPropertiesValues() As Object()
        Dim oProps As Reflection.PropertyInfo() = Me.GetProperties()
        ' VB array bounds are upper indexes, so Length - 1 gives one slot per property. With no
        ' properties the bound is -1 and the array is empty.
        Dim oValues(oProps.Length - 1) As Object
        For L As Integer = 0 To oProps.GetUpperBound(0)
            ' Reads each property on this instance by name, passing Nothing for index arguments.
            ' The boxed value goes to the same index L as its PropertyInfo, so empty readings come
            ' back as Nothing.
            oValues(L) = Me.GetType().GetProperty(oProps(L).Name).GetValue(Me, Nothing)
        Next
        Return oValues
    End Function

End Class
