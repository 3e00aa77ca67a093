Imports System.IO.StringReader

Imports System.Data.DataTable
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports ht4n
Imports BD
Imports C1.Win.C1TrueDBGrid
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Imaging

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form
End Class
