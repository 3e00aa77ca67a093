' Shared helpers for the Datos module: opening the module-level database connections, checking for
' and dropping SQL Server tables and views, reducing text to a restricted character set,
' converting images to and from bytes, rounding, calendar and spreadsheet-column helpers, a
' two-digit check computation, rate lookups on a shared DataView, and exporting DataTables or
' DataSets to workbooks with ClosedXML. conectar has to run first, because the other database
' helpers use the shared db or dbTM connections and several of them never open the connection
' themselves. Many methods handle errors locally by showing a message box titled "Welnerio". After
' that the method either carries on or returns its default value, so the caller gets False, 0 or
' Nothing instead of an exception.
Imports Excel = ClosedXML.Excel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading

Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports DataDis
Imports Ionic.Zip
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Module Datos

    ''' <summary>
    ''' Creates and opens each shared connection only while its field is still Nothing, so calling
    ''' it again leaves existing connections untouched. Every connection except db is optional: it
    ''' is built only when its server and database settings are not blank.
    ''' </summary>
    Public Sub conectar()
        ' If any step fails, the handler shows the message and resumes at the statement after the
        ' one that failed, so the remaining connections are still attempted.
        On Error GoTo Err_

        'Abre la BBDD de la empresa long ------------------------------------------------
        If db Is Nothing Then
            ' With a debugger attached the connection uses a SQL login, and otherwise Windows
            ' integrated security (SSPI). Connection Timeout=0 makes the open wait without limit,
            ' and MultipleActiveResultSets lets several readers share this one connection.
            If Diagnostics.Debugger.IsAttached Then
                db = New SqlClient.SqlConnection("Data Source=" & server & ";Initial Catalog=" & nombreBD & ";User ID=<user>;Password=<password>;Integrated Security=False;Connection Timeout=0;MultipleActiveResultSets=True")
            Else
                db = New SqlClient.SqlConnection("Data Source=" & server & ";Initial Catalog=" & nombreBD & ";Integrated Security=SSPI;Connection Timeout=0;MultipleActiveResultSets=True")
            End If
            db.Open()
        End If

        ' dbTM is created only when both serverTM and nombreBDTM hold text after trimming.
        If dbTM Is Nothing AndAlso serverTM.Trim <> "" AndAlso nombreBDTM.Trim <> "" Then
            If Diagnostics.Debugger.IsAttached Then
                dbTM = New SqlClient.SqlConnection("Data Source=" & serverTM & ";Initial Catalog=" & nombreBDTM & ";User ID=<user>;Password=<password>;Integrated Security=False;Connection Timeout=0;MultipleActiveResultSets=True")
            Else
                dbTM = New SqlClient.SqlConnection("Data Source=" & serverTM & ";Initial Catalog=" & nombreBDTM & ";Integrated Security=SSPI;Connection Timeout=0;MultipleActiveResultSets=True")
            End If
            dbTM.Open()
        End If

        ' dbNew and dbComer always use integrated security, whether or not a debugger is attached.
        If dbNew Is Nothing AndAlso serverNew.Trim <> "" AndAlso nombreBDNew.Trim <> "" Then
            dbNew = New SqlClient.SqlConnection("Data Source=" & serverNew & ";Initial Catalog=" & nombreBDNew & ";Integrated Security=SSPI;Connection Timeout=0;MultipleActiveResultSets=True")
            dbNew.Open()
        End If

        If dbComer Is Nothing AndAlso serverComer.Trim <> "" AndAlso nombreBDComer.Trim <> "" Then
            dbComer = New SqlClient.SqlConnection("Data Source=" & serverComer & ";Initial Catalog=" & nombreBDComer & ";Integrated Security=SSPI;Connection Timeout=0;MultipleActiveResultSets=True")
            dbComer.Open()
        End If

        ' The MySQL connection depends only on DatabaseWebXML being non-blank. Server, user and
        ' password are put into its connection string exactly as stored.
        If dbWeb Is Nothing AndAlso DatabaseWebXML.Trim <> "" Then
            dbWeb = New MySqlClient.MySqlConnection
            dbWeb.ConnectionString = "server=" & ServerWebXML & ";Database=" & DatabaseWebXML & ";user id=" & UserWebXML & ";password=" & passwordWebXML & ";"
            dbWeb.Open()
        End If

        Exit Sub
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True when Caracter appears in the whitelist of unaccented ASCII letters, digits,
    ''' space and the punctuation / - ? : ( ) . and comma. Anything else, including accented
    ''' letters, gives False.
    ''' </summary>
    Public Function CaracterValidoSEPA(ByVal Caracter As String) As Boolean
        Dim w_CaracterValidoSEPA As Boolean
        w_CaracterValidoSEPA = False
        Try
            Dim w_CadenaValidos As String

            w_CadenaValidos = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789/-?:()., "
            If w_CadenaValidos.IndexOf(Caracter) > -1 Then
                w_CaracterValidoSEPA = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return (w_CaracterValidoSEPA)
    End Function
    ''' <summary>
    ''' Produces a string made only of characters accepted by CaracterValidoSEPA. Accented vowels, ç
    ''' and ñ become their base letters, and º and ª become a period. For example, "Año 1º" becomes
    ''' "Ano 1.". Any other character outside the whitelist, such as quotes or "&amp;", is dropped.
    ''' </summary>
    Public Function QuitarNoValido(ByVal texto As String) As String
        On Error GoTo Err_

        Dim w_Acentos As String() = {"á", "é", "í", "ó", "ú", "Á", "É", "Í", "Ó", "Ú", "ç", "Ç", "ñ", "Ñ", "º", "ª", "ä", "ë", "ï", "ö", "ü", "Ä", "Ë", "Ï", "Ö", "Ü"}
        Dim w_AcentosQuitar As String() = {"a", "e", "i", "o", "u", "A", "E", "I", "O", "U", "c", "C", "n", "N", ".", ".", "a", "e", "i", "o", "u", "A", "E", "I", "O", "U"}
        Dim w_Count As Integer
        Dim w_Indice As Integer
        Dim w_Texto As String
        Dim w_I As Integer

        w_Count = w_Acentos.Count()
        ' The two arrays are paired by index, so both must keep the same length and order.
        For w_Indice = 0 To w_Count - 1
            texto = Replace(texto, w_Acentos(w_Indice), w_AcentosQuitar(w_Indice))
        Next

        texto.Replace("""", "").Replace("'", "").Replace("<", "").Replace(">", "").Replace("&", "")
        w_Texto = texto
        texto = ""
        ' Each Char is passed to CaracterValidoSEPA and kept only when it is accepted, which
        ' rebuilds texto character by character.
        For w_I = 0 To w_Texto.Length - 1
            If CaracterValidoSEPA(w_Texto(w_I)) Then
                texto = texto & w_Texto(w_I)
            End If
        Next

        Return (texto)

' On error the message is shown and the function returns its implicit result variable, which is
' Nothing at that point.
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Return QuitarNoValido
    End Function
    ''' <summary>
    ''' Counts matching rows in INFORMATION_SCHEMA.TABLES on the shared db connection, matching the
    ''' name as a parameter. Any count other than zero means the table exists. db must already be
    ''' open. On error the message is shown and False is returned.
    ''' </summary>
    Public Function ExisteTabla(ByVal NombreTabla As String) As Boolean
        On Error GoTo Err_
        Dim W_Result As SqlClient.SqlCommand

        W_Result = New SqlClient.SqlCommand
        W_Result.Connection = db
        W_Result.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        W_Result.Parameters.AddWithValue("@NombreTabla", If(NombreTabla, ""))

        Dim Existe As Integer
        Existe = W_Result.ExecuteScalar
        If Not (Existe = 0) Then
            Return (True)
        Else
            Return (False)
        End If

Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Return ExisteTabla
    End Function
    ''' <summary>
    ''' Drops the table from db only after the existence count confirms it is there, so asking for a
    ''' missing table does nothing. The same command object is reused for the DROP, and the table
    ''' name is joined into that statement text.
    ''' </summary>
    Public Sub BorrarTabla(ByVal NombreTabla As String)
        On Error GoTo Err_
        Dim W_Result As SqlClient.SqlCommand

        W_Result = New SqlClient.SqlCommand
        W_Result.Connection = db
        W_Result.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        W_Result.Parameters.AddWithValue("@NombreTabla", If(NombreTabla, ""))

        Dim Existe As Integer
        Existe = W_Result.ExecuteScalar
        If Not (Existe = 0) Then
            W_Result.Connection = db
            W_Result.CommandText = "Drop Table " & NombreTabla
            W_Result.ExecuteNonQuery()
        End If

        Exit Sub
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    ''' <summary>
    ''' Same check-then-drop sequence as BorrarTabla, but against the dbTM connection, which must
    ''' already exist and be open.
    ''' </summary>
    Public Sub BorrarTablaTM(ByVal NombreTabla As String)
        On Error GoTo Err_
        Dim W_Result As SqlClient.SqlCommand

        W_Result = New SqlClient.SqlCommand
        W_Result.Connection = dbTM

        W_Result.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        W_Result.Parameters.AddWithValue("@NombreTabla", If(NombreTabla, ""))

        Dim Existe As Integer
        Existe = W_Result.ExecuteScalar
        If Not (Existe = 0) Then
            W_Result.Connection = dbTM
            W_Result.CommandText = "Drop Table " & NombreTabla
            W_Result.ExecuteNonQuery()
        End If

        Exit Sub
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    ''' <summary>
    ''' Returns the application base directory. GetDirectoryName removes the trailing separator that
    ''' BaseDirectory usually ends with, so "C:\App\" becomes "C:\App". With backSlash set to True
    ''' the result is "C:\App\".
    ''' </summary>
    Public Function AppPath(Optional ByVal backSlash As Boolean = False) As String
        AppPath = IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory)
        If backSlash Then AppPath &= "\"
    End Function

    ''' <summary>
    ''' Encodes the image as PNG by writing it to a file named "tmp" in the application directory,
    ''' which is overwritten on each call, then reads the whole file back into a byte array.
    ''' Bytes2Image decodes the result.
    ''' </summary>
    Public Function Image2Bytes(ByVal img As Image) As Byte()
        On Error GoTo Err_
        Dim Bytes As Byte()
        Dim ImageFile As String
        Dim oFile As FileStream
        Dim Size As Integer
        Dim TmpBytes As Byte()

        'file
        ImageFile = AppPath(True) & "tmp"

        'save the file temporary
        oFile = New FileStream(ImageFile, FileMode.Create, FileAccess.ReadWrite)
        ' The stream has to be rewound after saving, because the read starts at the current
        ' position and would otherwise find nothing to read.
        img.Save(oFile, System.Drawing.Imaging.ImageFormat.Png)

        oFile.Position = 0

        'Write the size of file
        Size = oFile.Length
        ' The buffer is sized to the file length, so one Read call fills it completely.
        ReDim TmpBytes(0 To Size - 1)

        'read the bytes file
        oFile.Read(TmpBytes, 0, Size)

        'Close the file
        oFile.Close()

        Image2Bytes = TmpBytes

        Exit Function
Err_:
        ' On error the message is shown and execution continues at the next statement, so the
        ' function can return Nothing or a partly filled array.
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function
    ''' <summary>
    ''' Decodes PNG or other bitmap bytes into a Bitmap. It returns Nothing for a Nothing input, and
    ''' also when decoding fails; in that case the exception text only goes to the debug output.
    ''' </summary>
    Public Function Bytes2Image(ByVal bytes() As Byte) As Image
        If bytes Is Nothing Then Return Nothing
        Dim oMemoryStream As New MemoryStream(bytes)

        Dim oImage As Bitmap = Nothing
        Try
            oImage = New Bitmap(oMemoryStream)
        Catch ex As Exception
            Diagnostics.Debug.WriteLine(ex.Message)
        End Try

        Return (oImage)
    End Function

    ''' <summary>
    ''' Rounds with Math.Round, then, for non-zero values, formats the result with a
    ''' thousands-grouped mask that has exactly Decimales decimal places (0 to 12). The formatted
    ''' string is converted back to Double through the current culture. Zero skips the formatting
    ''' step and returns 0.
    ''' </summary>
    Public Function RoundSys(ByVal Numero As Double, ByVal Decimales As Integer) As Double
        On Error GoTo Err_
        Dim Mascara As String = ""

        RoundSys = Math.Round(Numero, Decimales)

        If Not (Numero = 0) Then
            If Decimales = 0 Then
                Mascara = "###,###,##0"
            End If
            If Decimales = 1 Then
                Mascara = "###,###,##0.0"
            End If
            If Decimales = 2 Then
                Mascara = "###,###,##0.00"
            End If
            If Decimales = 3 Then
                Mascara = "###,###,##0.000"
            End If
            If Decimales = 4 Then
                Mascara = "###,###,##0.0000"
            End If
            If Decimales = 5 Then
                Mascara = "###,###,##0.00000"
            End If
            If Decimales = 6 Then
                Mascara = "###,###,##0.000000"
            End If
            If Decimales = 7 Then
                Mascara = "###,###,##0.0000000"
            End If
            If Decimales = 8 Then
                Mascara = "###,###,##0.00000000"
            End If
            If Decimales = 9 Then
                Mascara = "###,###,##0.000000000"
            End If
            If Decimales = 10 Then
                Mascara = "###,###,##0.0000000000"
            End If
            If Decimales = 11 Then
                Mascara = "###,###,##0.00000000000"
            End If
            If Decimales = 12 Then
                Mascara = "###,###,##0.000000000000"
            End If

            ' Assigning the string returned by Format to the Double parameter relies on implicit
            ' conversion, which reads the group and decimal separators according to the current
            ' culture.
            Numero = Format(Numero, Mascara)
            RoundSys = Numero
        End If

        Exit Function
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the number of days in a month, with February checked through Bisiesto. A month
    ''' outside 1 to 12 matches no case and returns 0.
    ''' </summary>
    Public Function Dias_Mes(ByVal w_Año As Integer, ByVal w_Mes As Integer) As Integer
        Dim w_Retorno As Integer
        w_Retorno = 0
        Select Case w_Mes
            Case 1, 3, 5, 7, 8, 10, 12
                w_Retorno = 31
            Case 4, 6, 9, 11
                w_Retorno = 30
            Case 2
                If Bisiesto(w_Año) Then
                    w_Retorno = 29
                Else
                    w_Retorno = 28
                End If
        End Select
        Return w_Retorno
    End Function
    Public Function Bisiesto(ByVal w_Año As Integer) As Boolean
        ' And binds tighter than Or, so the test reads (divisible by 4 and not by 100) or
        ' divisible by 400. So 2024 and 2000 return True, while 1900 and 2023 return False.
        If w_Año Mod 4 = 0 And w_Año Mod 100 <> 0 Or w_Año Mod 400 = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Maps a 1-based column number to its letter name using a fixed table of 256 entries, from "A"
    ''' up to "IV". For example, 28 gives "AB". Index 0 is never filled and returns Nothing, and a
    ''' number above 256 or below 0 throws an index exception, because there is no handler here.
    ''' </summary>
    Public Function nombreColumna(ByVal numero As Integer) As String
        Dim w_Letras(256) As String
        Dim w_Letra As String

        w_Letras(1) = "A"
        w_Letras(2) = "B"
        w_Letras(3) = "C"
        w_Letras(4) = "D"
        w_Letras(5) = "E"
        w_Letras(6) = "F"
        w_Letras(7) = "G"
        w_Letras(8) = "H"
        w_Letras(9) = "I"
        w_Letras(10) = "J"
        w_Letras(11) = "K"
        w_Letras(12) = "L"
        w_Letras(13) = "M"
        w_Letras(14) = "N"
        w_Letras(15) = "O"
        w_Letras(16) = "P"
        w_Letras(17) = "Q"
        w_Letras(18) = "R"
        w_Letras(19) = "S"
        w_Letras(20) = "T"
        w_Letras(21) = "U"
        w_Letras(22) = "V"
        w_Letras(23) = "W"
        w_Letras(24) = "X"
        w_Letras(25) = "Y"
        w_Letras(26) = "Z"
        w_Letras(27) = "AA"
        w_Letras(28) = "AB"
        w_Letras(29) = "AC"
        w_Letras(30) = "AD"
        w_Letras(31) = "AE"
        w_Letras(32) = "AF"
        w_Letras(33) = "AG"
        w_Letras(34) = "AH"
        w_Letras(35) = "AI"
        w_Letras(36) = "AJ"
        w_Letras(37) = "AK"
        w_Letras(38) = "AL"
        w_Letras(39) = "AM"
        w_Letras(40) = "AN"
        w_Letras(41) = "AO"
        w_Letras(42) = "AP"
        w_Letras(43) = "AQ"
        w_Letras(44) = "AR"
        w_Letras(45) = "AS"
        w_Letras(46) = "AT"
        w_Letras(47) = "AU"
        w_Letras(48) = "AV"
        w_Letras(49) = "AW"
        w_Letras(50) = "AX"
        w_Letras(51) = "AY"
        w_Letras(52) = "AZ"
        w_Letras(53) = "BA"
        w_Letras(54) = "BB"
        w_Letras(55) = "BC"
        w_Letras(56) = "BD"
        w_Letras(57) = "BE"
        w_Letras(58) = "BF"
        w_Letras(59) = "BG"
        w_Letras(60) = "BH"
        w_Letras(61) = "BI"
        w_Letras(62) = "BJ"
        w_Letras(63) = "BK"
        w_Letras(64) = "BL"
        w_Letras(65) = "BM"
        w_Letras(66) = "BN"
        w_Letras(67) = "BO"
        w_Letras(68) = "BP"
        w_Letras(69) = "BQ"
        w_Letras(70) = "BR"
        w_Letras(71) = "BS"
        w_Letras(72) = "BT"
        w_Letras(73) = "BU"
        w_Letras(74) = "BV"
        w_Letras(75) = "BW"
        w_Letras(76) = "BX"
        w_Letras(77) = "BY"
        w_Letras(78) = "BZ"
        w_Letras(79) = "CA"
        w_Letras(80) = "CB"
        w_Letras(81) = "CC"
        w_Letras(82) = "CD"
        w_Letras(83) = "CE"
        w_Letras(84) = "CF"
        w_Letras(85) = "CG"
        w_Letras(86) = "CH"
        w_Letras(87) = "CI"
        w_Letras(88) = "CJ"
        w_Letras(89) = "CK"
        w_Letras(90) = "CL"
        w_Letras(91) = "CM"
        w_Letras(92) = "CN"
        w_Letras(93) = "CO"
        w_Letras(94) = "CP"
        w_Letras(95) = "CQ"
        w_Letras(96) = "CR"
        w_Letras(97) = "CS"
        w_Letras(98) = "CT"
        w_Letras(99) = "CU"
        w_Letras(100) = "CV"
        w_Letras(101) = "CW"
        w_Letras(102) = "CX"
        w_Letras(103) = "CY"
        w_Letras(104) = "CZ"
        w_Letras(105) = "DA"
        w_Letras(106) = "DB"
        w_Letras(107) = "DC"
        w_Letras(108) = "DD"
        w_Letras(109) = "DE"
        w_Letras(110) = "DF"
        w_Letras(111) = "DG"
        w_Letras(112) = "DH"
        w_Letras(113) = "DI"
        w_Letras(114) = "DJ"
        w_Letras(115) = "DK"
        w_Letras(116) = "DL"
        w_Letras(117) = "DM"
        w_Letras(118) = "DN"
        w_Letras(119) = "DO"
        w_Letras(120) = "DP"
        w_Letras(121) = "DQ"
        w_Letras(122) = "DR"
        w_Letras(123) = "DS"
        w_Letras(124) = "DT"
        w_Letras(125) = "DU"
        w_Letras(126) = "DV"
        w_Letras(127) = "DW"
        w_Letras(128) = "DX"
        w_Letras(129) = "DY"
        w_Letras(130) = "DZ"
        w_Letras(131) = "EA"
        w_Letras(132) = "EB"
        w_Letras(133) = "EC"
        w_Letras(134) = "ED"
        w_Letras(135) = "EE"
        w_Letras(136) = "EF"
        w_Letras(137) = "EG"
        w_Letras(138) = "EH"
        w_Letras(139) = "EI"
        w_Letras(140) = "EJ"
        w_Letras(141) = "EK"
        w_Letras(142) = "EL"
        w_Letras(143) = "EM"
        w_Letras(144) = "EN"
        w_Letras(145) = "EO"
        w_Letras(146) = "EP"
        w_Letras(147) = "EQ"
        w_Letras(148) = "ER"
        w_Letras(149) = "ES"
        w_Letras(150) = "ET"
        w_Letras(151) = "EU"
        w_Letras(152) = "EV"
        w_Letras(153) = "EW"
        w_Letras(154) = "EX"
        w_Letras(155) = "EY"
        w_Letras(156) = "EZ"
        w_Letras(157) = "FA"
        w_Letras(158) = "FB"
        w_Letras(159) = "FC"
        w_Letras(160) = "FD"
        w_Letras(161) = "FE"
        w_Letras(162) = "FF"
        w_Letras(163) = "FG"
        w_Letras(164) = "FH"
        w_Letras(165) = "FI"
        w_Letras(166) = "FJ"
        w_Letras(167) = "FK"
        w_Letras(168) = "FL"
        w_Letras(169) = "FM"
        w_Letras(170) = "FN"
        w_Letras(171) = "FO"
        w_Letras(172) = "FP"
        w_Letras(173) = "FQ"
        w_Letras(174) = "FR"
        w_Letras(175) = "FS"
        w_Letras(176) = "FT"
        w_Letras(177) = "FU"
        w_Letras(178) = "FV"
        w_Letras(179) = "FW"
        w_Letras(180) = "FX"
        w_Letras(181) = "FY"
        w_Letras(182) = "FZ"
        w_Letras(183) = "GA"
        w_Letras(184) = "GB"
        w_Letras(185) = "GC"
        w_Letras(186) = "GD"
        w_Letras(187) = "GE"
        w_Letras(188) = "GF"
        w_Letras(189) = "GG"
        w_Letras(190) = "GH"
        w_Letras(191) = "GI"
        w_Letras(192) = "GJ"
        w_Letras(193) = "GK"
        w_Letras(194) = "GL"
        w_Letras(195) = "GM"
        w_Letras(196) = "GN"
        w_Letras(197) = "GO"
        w_Letras(198) = "GP"
        w_Letras(199) = "GQ"
        w_Letras(200) = "GR"
        w_Letras(201) = "GS"
        w_Letras(202) = "GT"
        w_Letras(203) = "GU"
        w_Letras(204) = "GV"
        w_Letras(205) = "GW"
        w_Letras(206) = "GX"
        w_Letras(207) = "GY"
        w_Letras(208) = "GZ"
        w_Letras(209) = "HA"
        w_Letras(210) = "HB"
        w_Letras(211) = "HC"
        w_Letras(212) = "HD"
        w_Letras(213) = "HE"
        w_Letras(214) = "HF"
        w_Letras(215) = "HG"
        w_Letras(216) = "HH"
        w_Letras(217) = "HI"
        w_Letras(218) = "HJ"
        w_Letras(219) = "HK"
        w_Letras(220) = "HL"
        w_Letras(221) = "HM"
        w_Letras(222) = "HN"
        w_Letras(223) = "HO"
        w_Letras(224) = "HP"
        w_Letras(225) = "HQ"
        w_Letras(226) = "HR"
        w_Letras(227) = "HS"
        w_Letras(228) = "HT"
        w_Letras(229) = "HU"
        w_Letras(230) = "HV"
        w_Letras(231) = "HW"
        w_Letras(232) = "HX"
        w_Letras(233) = "HY"
        w_Letras(234) = "HZ"
        w_Letras(235) = "IA"
        w_Letras(236) = "IB"
        w_Letras(237) = "IC"
        w_Letras(238) = "ID"
        w_Letras(239) = "IE"
        w_Letras(240) = "IF"
        w_Letras(241) = "IG"
        w_Letras(242) = "IH"
        w_Letras(243) = "II"
        w_Letras(244) = "IJ"
        w_Letras(245) = "IK"
        w_Letras(246) = "IL"
        w_Letras(247) = "IM"
        w_Letras(248) = "IN"
        w_Letras(249) = "IO"
        w_Letras(250) = "IP"
        w_Letras(251) = "IQ"
        w_Letras(252) = "IR"
        w_Letras(253) = "IS"
        w_Letras(254) = "IT"
        w_Letras(255) = "IU"
        w_Letras(256) = "IV"

        ' Numbers 27 to 256 follow the two-letter pattern, where the first letter moves to the
        ' next one after every 26 columns.
        w_Letra = w_Letras(numero)
        Return (w_Letra)
    End Function
    ''' <summary>
    ''' Filters a typed key code: backspace (8), the minus sign (45) and the digits '0' to '9' (48
    ''' to 57) come back unchanged, and every other code becomes 0.
    ''' </summary>
    Function compruebaNumero(ByVal KeyAscii As Integer) As Integer

        If KeyAscii = 8 Then
            Return KeyAscii
        Else
            If KeyAscii = 45 Then
                Return KeyAscii
            Else
                If KeyAscii > 47 And KeyAscii < 58 Then
                    Return KeyAscii
                Else
                    Return 0
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds two single-digit check values and joins them into a two-character string. Each digit
    ''' of a 14-character string is multiplied by its weight from D10, the products are added, and
    ''' the sum modulo 11 is mapped to one digit. The ByRef arguments are only read, because PadLeft
    ''' returns new strings.
    ''' </summary>
    Public Function CalculaDigitoControl(ByRef Cuenta0 As String, ByRef cuenta1 As String, ByRef cuenta3 As String) As String
        On Error GoTo Err_
        Dim Retorno As String
        Dim D10 As String
        Dim Cadena1, Cadena2 As String
        Dim CD1, cD2 As String
        Dim U As Long
        Dim I As Integer

        Retorno = ""

        ' D10 holds 14 two-digit weights, read one pair per position. Its 28 characters must line
        ' up with the 14 characters of Cadena1 and of Cadena2.
        D10 = "0408051001020408051009070306"
        U = 0
        ' Cadena1 is six zeros followed by Cuenta0 and cuenta1, each left-padded to 4 digits. For
        ' "1234" and "5678" it is "00000012345678". PadLeft never shortens a value, so longer
        ' inputs would push the string past the 14 weights.
        Cadena1 = "000000" + Cuenta0.PadLeft(4, "0") & cuenta1.PadLeft(4, "0")

        For I = 2 To Len(Cadena1) * 2 Step 2
            U = U + (D10.Substring(I - 2, 2) * Cadena1.Substring(I / 2 - 1, 1))
        Next I

        ' A remainder of 0 or 1 is used as it is, and a remainder from 2 to 10 becomes 11 minus
        ' the remainder, so the digit is always between 0 and 9. 231 Mod 11 = 0 gives CD1 = "0",
        ' and a remainder of 10 would give "1".
        If U Mod 11 < 2 Then
            CD1 = Trim(Str(U Mod 11))
        Else
            CD1 = Trim(Str(11 - (U Mod 11)))
        End If

        ' The second value weights "0000" plus cuenta3 left-padded to 10 digits, using the same 14
        ' weights.
        Cadena2 = "0000" & cuenta3.PadLeft(10, "0")

        U = 0

        For I = 2 To Len(Cadena2) * 2 Step 2
            U = U + (D10.Substring(I - 2, 2) * Cadena2.Substring(I / 2 - 1, 1))
        Next I

        If U Mod 11 < 2 Then
            cD2 = Str(U Mod 11).Trim
        Else
            cD2 = Str(11 - (U Mod 11)).Trim
        End If

        Retorno = CD1 & cD2
        Return (Retorno)

Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Finds the rate for a year and month in the shared dvRemuneraciones view. Operador names the
    ''' column to read. It returns 0 when the view is Nothing, when no row matches or when the cell
    ''' is DBNull.
    ''' </summary>
    Public Function DimeRemuneracionOperadores(ByVal año As Integer, ByVal Mes As Integer, ByVal Operador As String) As Double
        'recupera de un dataview global con las tarifas los precios de cada mes
        Dim w_DimeRemuneracionOperadores As Double
        w_DimeRemuneracionOperadores = 0
        Try
            If Not dvRemuneraciones Is Nothing Then
                ' Setting RowFilter changes the shared view, and the filter stays in place after
                ' this call, so later users of dvRemuneraciones see the same filtered rows.
                dvRemuneraciones.RowFilter = "AÑO=" & año & " AND MES=" & Mes
                If dvRemuneraciones.ToTable.Rows.Count = 0 Then
                    w_DimeRemuneracionOperadores = 0
                Else
                    ' Only the first filtered row is read. ToTable builds a new table from the
                    ' filtered view every time it is called.
                    If Not dvRemuneraciones.ToTable.Rows(0).Item(Operador) Is System.DBNull.Value Then
                        w_DimeRemuneracionOperadores = Double.Parse(dvRemuneraciones.ToTable.Rows(0).Item(Operador))
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
        Return (w_DimeRemuneracionOperadores)
    End Function

    ''' <summary>
    ''' Finds the price whose DesdeFecha to HastaFecha range contains fecha for the given operator
    ''' type. It reads the Precio column of the first match, and returns 0 when the view is missing,
    ''' nothing matches or the price is DBNull.
    ''' </summary>
    Public Function DimeRemuneracionOperadoresNuevo(ByVal fecha As Date, ByVal Operador As Integer) As Double
        'recupera de un dataview global con las tarifas los precios de cada mes
        Dim w_DimeRemuneracionOperadores As Double
        w_DimeRemuneracionOperadores = 0
        Try
            If Not dvRemuneraciones Is Nothing Then
                ' The date is placed inside quotes in the filter text using its default string
                ' form, and Operador is compared as a number. The filter stays on the shared view
                ' afterwards.
                dvRemuneraciones.RowFilter = "DesdeFecha <='" & fecha & "' AND HastaFecha >='" & fecha & "' and TipoOperador = " & Operador
                If dvRemuneraciones.ToTable.Rows.Count = 0 Then
                    w_DimeRemuneracionOperadores = 0
                Else
                    If Not dvRemuneraciones.ToTable.Rows(0).Item("Precio") Is System.DBNull.Value Then
                        w_DimeRemuneracionOperadores = Double.Parse(dvRemuneraciones.ToTable.Rows(0).Item("Precio"))
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
        Return (w_DimeRemuneracionOperadores)
    End Function

    ''' <summary>
    ''' Saves the table as one worksheet at RutaGrabar, and can then open the file with the program
    ''' associated with it. A table without a name gets the sheet name "Hoja1". A table with no rows
    ''' adds no sheet, but the save is still attempted.
    ''' </summary>
    Public Sub ExcelDataTable(ByVal dtExportar As DataTable, ByVal RutaGrabar As String, ByVal AbrirExcel As Boolean)
        Try
            'se crea el wb
            Dim w_wbExportaExcel As New Excel.XLWorkbook

            If dtExportar.Rows.Count > 0 Then
                If dtExportar.TableName = "" Then
                    dtExportar.TableName = "Hoja1"
                End If
                w_wbExportaExcel.Worksheets.Add(dtExportar, dtExportar.TableName)
            End If

            'se graba el wb
            w_wbExportaExcel.SaveAs(RutaGrabar)
            'se abre el WB
            If AbrirExcel Then
                ' Process.Start with a file path opens the file through the shell's file
                ' association.
                System.Diagnostics.Process.Start(RutaGrabar)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Writes each DataTable that has rows to its own worksheet in a single workbook. Sheet names
    ''' are cut to 31 characters, the longest name Excel accepts for a sheet. The workbook is saved
    ''' to NombreFichero and can then be opened.
    ''' </summary>
    Public Sub ExcelDataSet(ByVal dsExportar As DataSet, ByVal NombreFichero As String, ByVal AbrirExcel As Boolean)
        Try
            Dim w_Cont As Integer
            Dim w_Nombre As String
            'se crea el wb
            Dim w_wbExportaExcel As New Excel.XLWorkbook

            For w_Cont = 0 To dsExportar.Tables.Count - 1
                If dsExportar.Tables(w_Cont).Rows.Count > 0 Then
                    ' At most one sheet is added per table, so this count check never exceeds the
                    ' number of tables in the DataSet.
                    If w_wbExportaExcel.Worksheets.Count < dsExportar.Tables.Count Then
                        w_Nombre = dsExportar.Tables(w_Cont).TableName
                        If w_Nombre.Length > 31 Then
                            w_Nombre = w_Nombre.Substring(0, 31)
                        End If
                        w_wbExportaExcel.Worksheets.Add(dsExportar.Tables(w_Cont), w_Nombre)
                    End If
                End If

            Next

            'se graba el wb
            w_wbExportaExcel.SaveAs(NombreFichero)
            'se abre el WB
            If AbrirExcel Then
                System.Diagnostics.Process.Start(NombreFichero)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the price table holds exactly one row for each day from FechaInicio to
    ''' FechaFin, inclusive, for the current CodigoEmpresa and the given concept. With
    ''' HistoricoCierres it also filters by Cierre in the history table. Errors give False after
    ''' showing the message.
    ''' </summary>
    Public Function EstanTodosLosPrecios(ByVal Concepto As String, ByVal FechaInicio As Date, ByVal FechaFin As Date, ByVal HistoricoCierres As Boolean, Optional ByVal Cierre As String = "") As Boolean
        Dim w_EstanTodosLosPrecios As Boolean
        Dim w_Dias As Integer
        Dim w_Tabla As String
        Dim w_Sql As String
        Dim w_Cmd As SqlClient.SqlCommand
        Dim w_Count As Integer

        w_EstanTodosLosPrecios = False
        Try
            ' Only "SI3" prices start in 2015: a range that lies entirely before 2015 counts as
            ' complete. A range starting earlier is moved to start on 1 January 2015. For example,
            ' 20 Dec 2014 to 10 Jan 2015 becomes 1 to 10 Jan 2015, which needs 10 rows.
            If Concepto = "SI3" Then
                If FechaInicio.Year < 2015 AndAlso FechaFin.Year < 2015 Then
                    w_EstanTodosLosPrecios = True
                    Return (w_EstanTodosLosPrecios) 'antes de 2015 no se comprueba ya que no hay precios de ese concepto
                ElseIf FechaInicio.Year < 2015 Then
                    FechaInicio = "01/01/2015"
                ElseIf FechaFin.Year < 2015 Then
                    FechaInicio = "01/01/2015"
                    FechaFin = "01/01/2015"
                End If
            End If

            'dias de simulacion
            w_Dias = DateDiff(DateInterval.Day, FechaInicio, FechaFin) + 1

            'miro que tabla toca leer
            w_Tabla = "PoolPreciosREE"
            If HistoricoCierres Then
                w_Tabla = "PoolPReciosREEHistorico"
            End If

            w_Sql = ""
            'Leemos los PVB de nuestra base de datos
            w_Cmd = New SqlClient.SqlCommand  'aqui en lugar de los objetos borland uno un SqlCommand
            w_Cmd.Connection = db
            w_Cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            w_Cmd.Parameters.Add("@INICIO", SqlDbType.DateTime).Value = FechaInicio
            w_Cmd.Parameters.Add("@FIN", SqlDbType.DateTime).Value = FechaFin
            w_Cmd.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = Concepto
            ' @CIERRE is always added, but the SQL refers to it only when HistoricoCierres adds
            ' the CIERRE condition.
            w_Cmd.Parameters.AddWithValue("@CIERRE", If(Cierre, ""))

            w_Sql = "SELECT COUNT(*) FROM " & w_Tabla &
              " WHERE EMPRESA=@EMPRESA AND CONCEPTO=@CONCEPTO AND FECHA >=@INICIO AND FECHA <=@FIN " & IIf(HistoricoCierres, " AND CIERRE=@CIERRE", "")

            w_Cmd.CommandText = w_Sql
            ' Unlike ExisteTabla, this reopens db when it is not open, but db must already have
            ' been created by conectar.
            If Not db.State = ConnectionState.Open Then db.Open()
            w_Count = w_Cmd.ExecuteScalar
            If w_Dias = w_Count Then
                w_EstanTodosLosPrecios = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

        Return (w_EstanTodosLosPrecios)
    End Function

    ''' <summary>
    ''' Drops a view from db after checking that the name appears in INFORMATION_SCHEMA.TABLES,
    ''' which lists views as well as tables. A missing name does nothing. The connection is reopened
    ''' if needed before each command runs.
    ''' </summary>
    Public Sub BorrarVista(ByVal NombreTabla As String)
        On Error GoTo Err_
        Dim W_Result As SqlClient.SqlCommand

        W_Result = New SqlClient.SqlCommand
        W_Result.Connection = db
        W_Result.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        W_Result.Parameters.AddWithValue("@NombreTabla", If(NombreTabla, ""))

        If Not db.State = ConnectionState.Open Then
            db.Open()
        End If

        Dim Existe As Integer
        Existe = W_Result.ExecuteScalar
        If Not (Existe = 0) Then
            W_Result.Connection = db
            W_Result.CommandText = "Drop View " & NombreTabla
            If Not db.State = ConnectionState.Open Then
                db.Open()
            End If
            W_Result.ExecuteNonQuery()
        End If

        Exit Sub
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

End Module
