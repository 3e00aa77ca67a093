Imports MySql.Data.MySqlClient
Imports Ionic.Zip
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Xml.Serialization

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

End Class
