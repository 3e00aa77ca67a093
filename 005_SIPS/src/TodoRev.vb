Public Class TodoRev
    Public Property Paginas As List(Of PaginaRev)
End Class

Public Class PaginaRev
    Public Property nPagina As Int32
    Public Property Abonados As List(Of AbonadoRev)

    Public Function GetProperties() As System.Reflection.PropertyInfo()
        Dim oType As Type = Me.GetType
        Return oType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.FlattenHierarchy)
    End Function

    ''' <summary>
    ''' Same reflection pattern as Curva: one value per property, at the same index as in this
    ''' call's GetProperties array.
    ''' </summary>
    Public Function GetPropertiesValues() As Object()
        Dim oProps As Reflection.PropertyInfo() = Me.GetProperties()
        Dim oValues(oProps.Length - 1) As Object
        For L As Integer = 0 To oProps.GetUpperBound(0)
            oValues(L) = Me.GetType().GetProperty(oProps(L).Name).GetValue(Me, Nothing)
        Next
        Return oValues
    End Function
End Class
