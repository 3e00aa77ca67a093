Partial Public Class FacturaE
    ''' <summary>
    ''' Twin of IESA for the EVREVIA invoice copy. IESA switches its upload on only for a company
    ''' holding a fixed key; the code names no key for EVREVIA, so none is made and the feature
    ''' stays off: this always returns False.
    ''' </summary>
    Private Function EVREVIA(cliente As Long) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Twin of ContinuarIESA: hands the invoice XML to the same platform upload. Unreachable
    ''' while EVREVIA stays off.
    ''' </summary>
    Private Sub ContinuarEVREVIA(XML As String)
        ContinuarIESA(XML)
    End Sub
End Class
