''' <summary>
''' Operation codes held in Datos.TipoOperacion for the FTP forms, the same codes frmFTP runs:
''' 1 uploads the files and 2 deletes them (FrmPDFBloque.SubirCSV sets Borrar and then Subir).
''' </summary>
Public Enum TiposOperacion
    Subir = 1
    Borrar = 2
End Enum
