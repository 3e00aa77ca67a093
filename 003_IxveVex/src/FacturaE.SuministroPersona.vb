' Builds pieces of an electronic invoice from SQL Server rows for the invoice already loaded in
' dtFact: two plain-text blocks (supply address and meter readings) stored in the shared fields
' DireccionSuministro and Lecturas, and the party element (LegalEntity or Individual) written into
' a caller-supplied XmlTextWriter. CrearPersona writes its opening element, then hands the same
' writer to DatosRegistro, CrearDireccion and CrearDetallesContacto before closing it. All methods
' reuse the class-level sql, cmd and da fields and expect dtFact, and for the address dtAbonados,
' to hold at least one row beforehand. Any exception is swallowed: errorGen is set to True and the
' method returns with whatever it had built or written so far.
Imports System.Xml
Imports System.Security.Cryptography
Imports Ionic.Zip
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Partial Public Class FacturaE

    ''' <summary>
    ''' Composes DireccionSuministro from the street fields of dtFact(0), then city and province
    ''' looked up by the Ciudad code, ending with " ESP".
    ''' </summary>
    Private Sub CrearDireccionSuminitro()

        Try
            'Rellenamos todos los datos
            sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = dtFact(0)("AñoLectura")
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = dtFact(0)("BimLectura")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFact(0)("CodAbonado")
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = dtFact(0)("NumFactura")
            da = New SqlDataAdapter(cmd)
            ' Fill adds rows to whatever dtPeaje already holds, and only row 0 is read afterwards;
            ' with no matching row, dtPeaje(0) on the next query throws and the catch sets
            ' errorGen.
            da.Fill(dtPeaje)

            sql = "SELECT * FROM EmpresasDistribuidoras WHERE Empresa=@Empresa AND Codigo=@Codigo"
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtPeaje(0)("EmpCualificadoPeaje")
            da = New SqlDataAdapter(cmd)
            ' Loads the distributor row whose Codigo is the EmpCualificadoPeaje of the toll
            ' invoice into dtDist.
            da.Fill(dtDist)

            'Rellenamos los datos
            DireccionSuministro = "Direccion Suministro: "

            'La dirección tiene que estar rellena obligatoriamente
            'SI hay vía
            If dtFact(0)("NombreCalle") IsNot DBNull.Value Then
                ' Each part is appended with a trailing space, so absent (DBNull) parts simply
                ' disappear from the text.
                DireccionSuministro &= dtFact(0)("NombreCalle").ToString & " "
            End If
            'Si hay tipo de numeracion
            If dtFact(0)("NumDomicilio") IsNot DBNull.Value Then
                DireccionSuministro &= dtFact(0)("NumDomicilio").ToString & " "
            End If
            'si hay Extnumerodomici1
            If dtFact(0)("Extnumerodomici1") IsNot DBNull.Value Then
                DireccionSuministro &= dtFact(0)("Extnumerodomici1").ToString & " "
            End If
            'Si hay ampextension1
            If dtFact(0)("AmpExtension1") IsNot DBNull.Value Then
                DireccionSuministro &= dtFact(0)("AmpExtension1").ToString & " "
            End If
            'Si hay CodPostal1
            If dtFact(0)("CodPostal1") IsNot DBNull.Value Then
                ' Postal code, city and province get an extra leading space on top of the previous
                ' trailing one, e.g. "Direccion Suministro: Mayor 5 " plus "28001" gives
                ' "Direccion Suministro: Mayor 5  28001 ".
                DireccionSuministro &= " "
                DireccionSuministro &= dtFact(0)("CodPostal1").ToString & " "
            End If
            'Si hay ciudad
            sql = "SELECT [texto-ciudad] FROM Ciudades WHERE Codigo=@Codigo"
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            ' ExecuteScalar returns Nothing, not DBNull, when no Ciudades row matches; both take
            ' the dtAbonados fallback. Datos.db must be open here: Fill opens a closed
            ' connection by itself, but ExecuteScalar does not.
            If cmd.ExecuteScalar() IsNot Nothing AndAlso cmd.ExecuteScalar() IsNot DBNull.Value Then
                DireccionSuministro &= " "
                ' The scalar query is run again here to get the text, so the Ciudades lookup can
                ' hit the database three times.
                DireccionSuministro &= cmd.ExecuteScalar() & " "
            ElseIf dtAbonados(0)("Ciudad") IsNot DBNull.Value Then
                DireccionSuministro &= " "
                DireccionSuministro &= dtAbonados(0)("Ciudad") & " "
            End If
            'Si hay provincia
            sql = "SELECT TP.[prov-nom] FROM TablaProvincias TP inner join Ciudades C ON TP.[prov-cod]=C.Provincia WHERE C.Codigo=@Codigo"
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            ' With no matching row ExecuteScalar returns Nothing, which passes this DBNull test; &
            ' treats Nothing as an empty string, so only the two spaces are added.
            If cmd.ExecuteScalar() IsNot DBNull.Value Then
                DireccionSuministro &= " "
                DireccionSuministro &= cmd.ExecuteScalar() & " "
            End If

            ' Appended unconditionally, so the text always ends in " ESP" even when every part
            ' above was empty.
            DireccionSuministro &= " ESP"


        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes Lecturas as a date range line followed by ACTIVA, REACTIVA and MAXIMETRO sections for
    ''' periods 1 to 6, taken from the FacturaPeaje row.
    ''' </summary>
    Private Sub CrearLecturas()
        Try
            'Rellenamos todos los datos
            sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = dtFact(0)("AñoLectura")
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = dtFact(0)("BimLectura")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFact(0)("CodAbonado")
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = dtFact(0)("NumFactura")
            da = New SqlDataAdapter(cmd)
            da.Fill(dtPeaje)

            ' Both reading dates are formatted day/month/year regardless of the current culture.
            Lecturas = "Fecha desde " & Format(dtFact(0)("FechaLecturaAnt"), "dd/MM/yyyy") & " hasta " & Format(dtFact(0)("FechaLectura"), "dd/MM/yyyy") & vbCrLf
            Lecturas &= "ACTIVA " & vbCrLf
            'Lecturas Activas
            For i As Integer = 1 To 6
                ' A DBNull reading counts as 0; otherwise the value is converted to text and
                ' parsed with the current culture.
                Dim LecturaAnt As Double = If(dtPeaje(0)("LecturaP" & i & "Ant") Is DBNull.Value, 0, Double.Parse(dtPeaje(0)("LecturaP" & i & "Ant")))
                Dim LecturaAct As Double = If(dtPeaje(0)("LecturaP" & i & "Act") Is DBNull.Value, 0, Double.Parse(dtPeaje(0)("LecturaP" & i & "Act")))
                ' "F" gives two decimals with no grouping in the current culture; replacing the
                ' comma makes the decimal mark a dot, e.g. 1234.5 under a Spanish culture gives
                ' "1234,50" and then "1234.50".
                Lecturas &= "Periodo" & i & " Lect. anterior " & LecturaAnt.ToString("F").Replace(",", ".") & " " & dtFact(0)("SeñalAnterior") & " Lect. actual " & LecturaAct.ToString("F").Replace(",", ".") & " " & dtFact(0)("SeñalActual") & vbCrLf
            Next
            Lecturas &= " REACTIVA " & vbCrLf
            'Lecturas Reactivas
            For i As Integer = 1 To 6
                Dim LecturaReacAnt As Double
                Dim LecturaReacAct As Double
                ' Same rule as the active readings: a missing reactive reading is printed as 0.00
                ' rather than skipped.
                If dtPeaje(0)("LecturaReacP" & i & "Ant") Is DBNull.Value Then
                    LecturaReacAnt = 0
                Else
                    LecturaReacAnt = Double.Parse(dtPeaje(0)("LecturaReacP" & i & "Ant"))
                End If
                If dtPeaje(0)("LecturaReacP" & i & "Act") Is DBNull.Value Then
                    LecturaReacAct = 0
                Else
                    LecturaReacAct = Double.Parse(dtPeaje(0)("LecturaReacP" & i & "Act"))
                End If
                Lecturas &= "Periodo" & i & " Lect. anterior " & LecturaReacAnt.ToString("F").Replace(",", ".") & " " & dtFact(0)("SeñalAnterior") & " Lect. actual " & LecturaReacAct.ToString("F").Replace(",", ".") & " " & dtFact(0)("SeñalActual") & vbCrLf
            Next
            Lecturas &= " MAXIMETRO " & vbCrLf
            'Lecturas Maximetro
            For i As Integer = 1 To 6
                ' Unlike the other two sections, periods with no maximeter value produce no line,
                ' so this section can have from zero to six lines.
                If Not dtPeaje(0)("LecturaMaxP" & i) Is DBNull.Value Then
                    Dim LecturaMaxi As Double = Double.Parse(dtPeaje(0)("LecturaMaxP" & i))
                    Lecturas &= "Periodo" & i & " Consumo calculado " & LecturaMaxi.ToString("F").Replace(",", ".") & vbCrLf
                End If
            Next

        Catch ex As Exception
            errorGen = True
        End Try
    End Sub


    ''' <summary>
    ''' Crea las tags de InvoiceIssuer y Buyer
    ''' Ya que es una parte del codigo común para ambos
    ''' </summary>
    ''' <param name="XMLW">PArametro por referencia</param>
    ''' <param name="seller">Vendedor(true) Comprados(false)</param>
    ''' <remarks></remarks>
    Private Sub CrearPersona(ByVal seller As Boolean, ByVal juridica As Boolean, ByVal spain As Boolean, ByRef XMLW As XmlTextWriter)
        ' On an exception before the first WriteStartElement nothing is written; after it the
        ' element stays open in the writer.
        Try
            'Vairbales auxiliares
            Dim CorpName As String = ""
            Dim TradeName As String = ""
            Dim NameAbo As String = ""
            Dim Name As String = ""
            Dim FSurname As String = ""
            Dim SSurname As String = ""

            'Sacamos los datos necesarios
            'Vendedor    
            If seller Then
                ' The seller only gets CorpName; Name and surnames stay empty, so a seller with
                ' juridica False reaches the Individual branch with empty names.
                CorpName = Emp.Nombre
            Else
                'Comprador
                'si es juridico
                If juridica Then
                    sql = "SELECT NombreAbonado FROM ReciboGrafico WHERE NumFactura = @Factura"
                    cmd = New SqlCommand(sql, Datos.db)
                    cmd.CommandTimeout = 0
                    cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
                    ' Takes the first column of the first ReciboGrafico row for this invoice
                    ' number; with no row CorpName becomes Nothing.
                    CorpName = cmd.ExecuteScalar()
                Else
                    dtPersona = New DataTable
                    sql = "SELECT A.NombreAbonado, A.Nombre, A.Apellido1, A.Apellido2 FROM Abonados A INNER JOIN ReciboGrafico R ON A.Empresa=R.Empresa AND A.CodAbonado=R.CodAbonado WHERE R.NumFactura = @Factura"
                    cmd = New SqlCommand(sql, Datos.db)
                    cmd.CommandTimeout = 0
                    cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
                    da = New SqlDataAdapter(cmd)
                    da.Fill(dtPersona)
                    ' Columns are read by position in the SELECT order; a DBNull column cannot
                    ' convert to String and throws here, before anything is written.
                    NameAbo = dtPersona(0)(0)
                    Name = dtPersona(0)(1)
                    FSurname = dtPersona(0)(2)
                    SSurname = dtPersona(0)(3)
                End If

            End If

            'Proceso
            'Si es juridica
            If juridica Then
                XMLW.WriteStartElement("LegalEntity")

                'corp
                XMLW.WriteStartElement("CorporateName")
                XMLW.WriteString(CorpName)
                XMLW.WriteEndElement()

                'Trade name opcional
                'Solo se mete si la empresa esta identificada con nombre comercial
                Dim NC As Boolean = False
                If NC Then
                    XMLW.WriteStartElement("TradeName")
                    XMLW.WriteString(TradeName)
                    XMLW.WriteEndElement()
                End If

                'Datos de registro opcional
                'Solo si es el procesador
                If seller Then
                    ' Registration data is passed the seller flag only for the issuing party.
                    DatosRegistro(XMLW, seller)
                Else
                    'Solo para pruebas
                    'Regresar a false en la siguiente linea en prod!!!!!!!!
                    Dim reg As Boolean = False
                    If reg Then
                        DatosRegistro(XMLW)
                    End If
                End If

            Else
                'Crando de las personas individuales
                'Nombre y apellidos rellenos obligatoriamente
                If Name = "" Or FSurname = "" Then
                    ' The message box only warns: the Individual element is still written with
                    ' whatever values are present.
                    MessageBox.Show("El nombre y apellidos del cliente no están correctamente insertados en los campos correspondientes de la base de datos. La factura no se generará correctamente. Por favor revise los datos en la base de datos", "Welnerio - Error en la base de datos")
                End If
                XMLW.WriteStartElement("Individual")
                'Nombre
                XMLW.WriteStartElement("Name")
                XMLW.WriteString(Name)
                XMLW.WriteEndElement()
                'surname 1
                XMLW.WriteStartElement("FirstSurname")
                XMLW.WriteString(FSurname)
                XMLW.WriteEndElement()
                'Surname 2 Opcional
                If SSurname <> "" Then
                    XMLW.WriteStartElement("SecondSurname")
                    XMLW.WriteString(SSurname)
                    XMLW.WriteEndElement()
                End If
            End If

            'Address
            CrearDireccion(seller, spain, XMLW, False)

            'ContactDetails opcional
            CrearDetallesContacto(XMLW, seller, False)

            'Cerramos el grupo
            XMLW.WriteEndElement()

        Catch ex As Exception
            ' The writer is not rolled back, so the caller must check errorGen rather than rely on
            ' the XML being well-formed.
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Datos de registro legales de la empresa
    ''' </summary>
    ''' <param name="XMLW">Puntero</param>
    ''' <param name="seller">seller(true) buyer(false)</param>
    ''' <remarks></remarks>
    Private Sub DatosRegistro(ByRef XMLW As XmlTextWriter, Optional ByVal seller As Boolean = False)
        ' Every child of RegistrationData sits behind its own local flag, all set to False here,
        ' so the method writes nothing unless they are changed.
        Try
            'En principio no hay que generar datos de registro, solo en pruebas

            Dim Reg As Boolean = False
            If Reg Then
                'Empezamos
                XMLW.WriteStartElement("RegistrationData")
                'Book
                Dim book As Boolean = False
                ' Children, when enabled, are written in a fixed order: Book,
                ' RegisterOfCompaniesLocation, Sheet, Folio, Section, Volume,
                ' AdditionalRegistrationData, each with a constant Spanish text.
                If book Then
                    XMLW.WriteStartElement("Book")
                    XMLW.WriteString("Libro")
                    XMLW.WriteEndElement()
                End If
                'RegisterOfCompaniesLocation
                Dim RMTG As Boolean = False
                If RMTG Then
                    XMLW.WriteStartElement("RegisterOfCompaniesLocation")
                    XMLW.WriteString("Registro Mercantil")
                    XMLW.WriteEndElement()
                End If
                'Sheet
                Dim sheet As Boolean = False
                If sheet Then
                    XMLW.WriteStartElement("Sheet")
                    XMLW.WriteString("Hoja")
                    XMLW.WriteEndElement()
                End If
                'Folio
                Dim folio As Boolean = False
                If folio Then
                    XMLW.WriteStartElement("Folio")
                    XMLW.WriteString("Folio")
                    XMLW.WriteEndElement()
                End If
                'Section
                Dim section As Boolean = False
                If section Then
                    XMLW.WriteStartElement("Section")
                    XMLW.WriteString("Sección")
                    XMLW.WriteEndElement()
                End If
                'volume
                Dim volume As Boolean = False
                If volume Then
                    XMLW.WriteStartElement("Volume")
                    XMLW.WriteString("Tomo")
                    XMLW.WriteEndElement()
                End If
                'AdditionalRegistrationData
                Dim AdRegData As Boolean = False
                If AdRegData Then
                    XMLW.WriteStartElement("AdditionalRegistrationData")
                    XMLW.WriteString("Otros datos registrales")
                    XMLW.WriteEndElement()
                End If

                ' Closes RegistrationData; it sits inside the If so the end tag is written only
                ' when the start tag was.
                XMLW.WriteEndElement()
            End If
        Catch ex As Exception
            ' As in the other methods, a failure is recorded only through errorGen.
            errorGen = True
        End Try
    End Sub

End Class
