Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports C1.C1Excel.Book
Imports C1.C1Excel
Imports System.Data.OleDb

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

End Class
