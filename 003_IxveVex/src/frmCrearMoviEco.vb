' Option 25 of Sub Main opens this form. It has no controls and shows only its title.
Public Class frmCrearMoviEco

End Class
