' Only this form's name survives: Sub Main opens it (see README), but the first commit holds no
' source for it, so it opens empty with the title its name gives.
Public Class frmRealacionProductoLinea

End Class
