' Sub Main opens this form (see README). It has no controls and no code, so it opens empty with
' the title its name gives.
Public Class frmRealacionProductoLinea

End Class
