' Declares a second set of XmlSerializer code lists for the FacturacionTD types, using the same
' XML namespace and the same mapping: XmlEnum text where one is given, otherwise the member name.
' Several enums share names and texts with those in Facturacion2017, but they are distinct types,
' so values pass between the two sets only by explicit conversion. CodigoDePaso, CodigoDelProceso
' and ConceptoRepercutible add members at the end of their lists. An integer cast from those added
' members into the Facturacion2017 enums gives values that no member there defines.
Namespace FacturacionTD

    ''' <summary>
    ''' Same six codes in the same order as Facturacion2017.AnomaliaMedida, so an integer cast
    ''' between the two keeps the code: Item99 is 5 in both.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum AnomaliaMedida
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum

    ''' <summary>
    ''' Codes 01 to 13, then 16, so Item13 holds 12 and Item16 holds 13. The integer 13 means code
    ''' 16 here but has no member in Facturacion2017.CodigoDePaso, which ends at Item12 with 11.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum CodigoDePaso
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
        <System.Xml.Serialization.XmlEnumAttribute("12")>
        Item12
        <System.Xml.Serialization.XmlEnumAttribute("13")>
        Item13
        <System.Xml.Serialization.XmlEnumAttribute("16")>
        Item16
    End Enum

    ''' <summary>
    ''' The first ten members match Facturacion2017.CodigoDelProceso in order, holding 0 to 9. E1,
    ''' T1, B2 and P0 add 10 to 13 and have no counterpart there.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum CodigoDelProceso
        A3
        B1
        C1
        C2
        M1
        F1
        D1
        W1
        Q1
        R1
        E1
        T1
        B2
        P0
    End Enum

    ''' <summary>
    ''' The first 51 members have the same codes and order as Facturacion2017.ConceptoRepercutible.
    ''' Codes 85, 86 and 87 follow with the integers 51 to 53.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ConceptoRepercutible
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
        <System.Xml.Serialization.XmlEnumAttribute("12")>
        Item12
        <System.Xml.Serialization.XmlEnumAttribute("13")>
        Item13
        <System.Xml.Serialization.XmlEnumAttribute("15")>
        Item15
        <System.Xml.Serialization.XmlEnumAttribute("16")>
        Item16
        <System.Xml.Serialization.XmlEnumAttribute("17")>
        Item17
        <System.Xml.Serialization.XmlEnumAttribute("18")>
        Item18
        <System.Xml.Serialization.XmlEnumAttribute("19")>
        Item19
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
        <System.Xml.Serialization.XmlEnumAttribute("33")>
        Item33
        <System.Xml.Serialization.XmlEnumAttribute("40")>
        Item40
        <System.Xml.Serialization.XmlEnumAttribute("41")>
        Item41
        <System.Xml.Serialization.XmlEnumAttribute("42")>
        Item42
        <System.Xml.Serialization.XmlEnumAttribute("43")>
        Item43
        <System.Xml.Serialization.XmlEnumAttribute("44")>
        Item44
        <System.Xml.Serialization.XmlEnumAttribute("45")>
        Item45
        <System.Xml.Serialization.XmlEnumAttribute("46")>
        Item46
        <System.Xml.Serialization.XmlEnumAttribute("47")>
        Item47
        <System.Xml.Serialization.XmlEnumAttribute("48")>
        Item48
        <System.Xml.Serialization.XmlEnumAttribute("49")>
        Item49
        <System.Xml.Serialization.XmlEnumAttribute("51")>
        Item51
        <System.Xml.Serialization.XmlEnumAttribute("52")>
        Item52
        <System.Xml.Serialization.XmlEnumAttribute("53")>
        Item53
        <System.Xml.Serialization.XmlEnumAttribute("54")>
        Item54
        <System.Xml.Serialization.XmlEnumAttribute("55")>
        Item55
        <System.Xml.Serialization.XmlEnumAttribute("56")>
        Item56
        <System.Xml.Serialization.XmlEnumAttribute("61")>
        Item61
        <System.Xml.Serialization.XmlEnumAttribute("62")>
        Item62
        <System.Xml.Serialization.XmlEnumAttribute("63")>
        Item63
        <System.Xml.Serialization.XmlEnumAttribute("64")>
        Item64
        <System.Xml.Serialization.XmlEnumAttribute("65")>
        Item65
        <System.Xml.Serialization.XmlEnumAttribute("66")>
        Item66
        <System.Xml.Serialization.XmlEnumAttribute("71")>
        Item71
        <System.Xml.Serialization.XmlEnumAttribute("72")>
        Item72
        <System.Xml.Serialization.XmlEnumAttribute("73")>
        Item73
        <System.Xml.Serialization.XmlEnumAttribute("74")>
        Item74
        <System.Xml.Serialization.XmlEnumAttribute("75")>
        Item75
        <System.Xml.Serialization.XmlEnumAttribute("76")>
        Item76
        <System.Xml.Serialization.XmlEnumAttribute("81")>
        Item81
        <System.Xml.Serialization.XmlEnumAttribute("82")>
        Item82
        <System.Xml.Serialization.XmlEnumAttribute("83")>
        Item83
        <System.Xml.Serialization.XmlEnumAttribute("84")>
        Item84
        ''' <summary>
        ''' Item85 holds 51, one past the highest integer in the Facturacion2017 list, so casting it
        ''' there gives a value no member defines.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("85")>
        Item85
        <System.Xml.Serialization.XmlEnumAttribute("86")>
        Item86
        <System.Xml.Serialization.XmlEnumAttribute("87")>
        Item87
    End Enum

    ''' <summary>
    ''' Same two codes, S and N, in the same order as in Facturacion2017, so S holds 0 in both.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum Indicativo
        S
        N
    End Enum

    ''' <summary>
    ''' Codes 01 to 03, holding the integers 0 to 2.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum IndicativoCurvaCarga
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
    End Enum

    ''' <summary>
    ''' IncludeInSchema:=False keeps this enum out of exported schemas. Its members stand for the
    ''' exact names FechaDesde, FechaHasta and FechaOperacion.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad", IncludeInSchema:=False)>
    Public Enum ItemsChoiceType
        FechaDesde
        FechaHasta
        FechaOperacion
    End Enum

    ''' <summary>
    ''' Keeps the names, order and integers of the Facturacion2017 list; [AS] escapes the keyword As
    ''' and is written as AS.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum MagnitudMedida
        AE
        [AS]
        R1
        R2
        R3
        R4
        PM
        EP
    End Enum

    ''' <summary>
    ''' Code 1 is integer 0 and code 2 is integer 1.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ModoControlPotencia
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
    End Enum

    ''' <summary>
    ''' Codes 01 to 11 with no gaps, matching Facturacion2017.MotivoFacturacion, so each integer is
    ''' the code minus one: Item11 holds 10.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum MotivoFacturacion
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
        <System.Xml.Serialization.XmlEnumAttribute("04")>
        Item04
        <System.Xml.Serialization.XmlEnumAttribute("05")>
        Item05
        <System.Xml.Serialization.XmlEnumAttribute("06")>
        Item06
        <System.Xml.Serialization.XmlEnumAttribute("07")>
        Item07
        <System.Xml.Serialization.XmlEnumAttribute("08")>
        Item08
        <System.Xml.Serialization.XmlEnumAttribute("09")>
        Item09
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("11")>
        Item11
    End Enum

End Namespace
