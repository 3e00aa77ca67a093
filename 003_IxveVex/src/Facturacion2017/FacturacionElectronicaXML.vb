' Declares the fixed code lists that XmlSerializer reads and writes as element or attribute text
' for the Facturacion2017 types, all placed in the same XML namespace through XmlType. Each enum
' maps members to XML text in one of two ways: a member with an XmlEnum attribute is written as
' that attribute's string, and a member without one is written as its own name. On reading, the
' incoming text must match one of those strings exactly, or the whole deserialization throws
' instead of falling back to a default. The members' integer values run from zero in declaration
' order and have no relation to the XML codes, so code that stores or casts these values as
' numbers works by position, not by code.
Namespace Facturacion2017

    ''' <summary>
    ''' Item01 to Item05 hold the integers 0 to 4 and Item99 holds 5, so CType(5, AnomaliaMedida)
    ''' gives Item99, whose XML text is 99. A field of this type that is never assigned holds 0 and
    ''' is therefore written as 01.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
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
    ''' Accepts exactly the two-digit texts 01 through 12. A document carrying 1 instead of 01 fails
    ''' to read, because the match is on the string, not on a number; Item12 holds the integer 11.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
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
    End Enum

    ''' <summary>
    ''' No member has an XmlEnum attribute, so each is written as its own name, such as A3 or R1,
    ''' and renaming a member changes the XML it produces and accepts.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum CodigoDelProceso
        ''' <summary>
        ''' A3 is first and holds 0, so it is what an unassigned field of this type serializes as.
        ''' </summary>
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
    End Enum

    ''' <summary>
    ''' The codes have gaps (no 10, 14, 21 to 32, 34 to 39, 50, 57 to 60, 67 to 70 or 77 to 80)
    ''' while the integers have none: Item11 holds 9 and Item33 holds 18. Code that compares or
    ''' stores these as numbers must not read the integer as the code.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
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
        ''' <summary>
        ''' Item84 is the last of 51 members, so 50 is the highest integer with a named member here.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("84")>
        Item84
    End Enum

    ''' <summary>
    ''' Two members written as S and N; S holds 0 and is the value a new field of this type starts
    ''' with.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum Indicativo
        S
        N
    End Enum

    ''' <summary>
    ''' Three codes, 01 to 03, holding the integers 0 to 2; the leading zero is part of the text
    ''' that must match on reading.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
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
    ''' IncludeInSchema:=False keeps this enum out of any XML schema exported from these types. With
    ''' no XmlEnum attributes, its members stand for the exact names FechaDesde, FechaHasta and
    ''' FechaOperacion, so those names must not be changed.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad", IncludeInSchema:=False)>
    Public Enum ItemsChoiceType
        FechaDesde
        FechaHasta
        FechaOperacion
    End Enum

    ''' <summary>
    ''' Eight codes, each written as its member name. R1 here belongs to this enum only and has no
    ''' link to CodigoDelProceso.R1, even though both write the same text.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum MagnitudMedida
        AE
        ''' <summary>
        ''' The brackets let the Visual Basic keyword As be used as a member name; the XML text is
        ''' AS.
        ''' </summary>
        [AS]
        R1
        R2
        R3
        R4
        PM
        EP
    End Enum

    ''' <summary>
    ''' Single-digit codes 1 and 2. Item1 holds the integer 0, so the integer and the code differ by
    ''' one.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ModoControlPotencia
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
    End Enum

    ''' <summary>
    ''' Codes 01 to 11 with no gaps, so each member's integer is its code minus one: Item07 holds 6.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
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

    ''' <summary>
    ''' Codes step by ten from 10 to 60, then jump to 99. The integers run 0 to 6, so Item30 holds 2
    ''' and Item99 holds 6.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum Procedencia
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
        <System.Xml.Serialization.XmlEnumAttribute("30")>
        Item30
        <System.Xml.Serialization.XmlEnumAttribute("40")>
        Item40
        <System.Xml.Serialization.XmlEnumAttribute("50")>
        Item50
        <System.Xml.Serialization.XmlEnumAttribute("60")>
        Item60
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum

    ''' <summary>
    ''' Three-digit texts with leading zeros; a document carrying 11 instead of 011 fails to read.
    ''' Because the codes jump from 008 to 011, Item011 holds the integer 8.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TarifaATRFact
        <System.Xml.Serialization.XmlEnumAttribute("001")>
        Item001
        <System.Xml.Serialization.XmlEnumAttribute("002")>
        Item002
        <System.Xml.Serialization.XmlEnumAttribute("003")>
        Item003
        <System.Xml.Serialization.XmlEnumAttribute("004")>
        Item004
        <System.Xml.Serialization.XmlEnumAttribute("005")>
        Item005
        <System.Xml.Serialization.XmlEnumAttribute("006")>
        Item006
        <System.Xml.Serialization.XmlEnumAttribute("007")>
        Item007
        <System.Xml.Serialization.XmlEnumAttribute("008")>
        Item008
        <System.Xml.Serialization.XmlEnumAttribute("011")>
        Item011
        <System.Xml.Serialization.XmlEnumAttribute("012")>
        Item012
        <System.Xml.Serialization.XmlEnumAttribute("013")>
        Item013
        <System.Xml.Serialization.XmlEnumAttribute("014")>
        Item014
        <System.Xml.Serialization.XmlEnumAttribute("015")>
        Item015
        <System.Xml.Serialization.XmlEnumAttribute("016")>
        Item016
        <System.Xml.Serialization.XmlEnumAttribute("017")>
        Item017
    End Enum

    ''' <summary>
    ''' Six two-letter codes written as their names; BI holds 0 and is the value of an unset field.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoAclaradorFinca
        BI
        KM
        NO
        PC
        PR
        SN
    End Enum

    ''' <summary>
    ''' Nineteen codes written as their names, all two letters except P. The integers follow the
    ''' listed order, which puts TG after TT, so TG holds 18 and TT holds 17.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoAparato
        BP
        CA
        CC
        CG
        CO
        CR
        CT
        IH
        IP
        MO
        P
        RG
        RT
        TA
        TC
        TI
        TP
        TT
        TG
    End Enum

    ''' <summary>
    ''' Twenty-three codes grouped by tens (10, 20 to 22, 30 to 33, 40 to 43, 60 to 66, 80 to 83).
    ''' The integers ignore that grouping, so Item60 holds 12 and Item83 holds 22.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoCodigoPeriodoDH
        <System.Xml.Serialization.XmlEnumAttribute("10")>
        Item10
        <System.Xml.Serialization.XmlEnumAttribute("20")>
        Item20
        <System.Xml.Serialization.XmlEnumAttribute("21")>
        Item21
        <System.Xml.Serialization.XmlEnumAttribute("22")>
        Item22
        <System.Xml.Serialization.XmlEnumAttribute("30")>
        Item30
        <System.Xml.Serialization.XmlEnumAttribute("31")>
        Item31
        <System.Xml.Serialization.XmlEnumAttribute("32")>
        Item32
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
        <System.Xml.Serialization.XmlEnumAttribute("60")>
        Item60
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
        <System.Xml.Serialization.XmlEnumAttribute("80")>
        Item80
        <System.Xml.Serialization.XmlEnumAttribute("81")>
        Item81
        <System.Xml.Serialization.XmlEnumAttribute("82")>
        Item82
        <System.Xml.Serialization.XmlEnumAttribute("83")>
        Item83
    End Enum

    ''' <summary>
    ''' Codes 1 to 4, 6 and 8, with Item6 holding 4 and Item8 holding 5. Casting the code number 6
    ''' yields an integer that no member defines, and XmlSerializer refuses to write it.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoDHEdM
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
        <System.Xml.Serialization.XmlEnumAttribute("3")>
        Item3
        <System.Xml.Serialization.XmlEnumAttribute("4")>
        Item4
        <System.Xml.Serialization.XmlEnumAttribute("6")>
        Item6
        <System.Xml.Serialization.XmlEnumAttribute("8")>
        Item8
    End Enum

    ''' <summary>
    ''' Five one-letter codes written as their names in the order A, N, R, C, G; A holds 0 and is
    ''' the value of an unset field.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoFactura
        A
        N
        R
        C
        G
    End Enum

    ''' <summary>
    ''' Five two-letter codes written as their names; NI holds 0.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoIdentificador
        NI
        NV
        OT
        PS
        NE
    End Enum

    ''' <summary>
    ''' Codes 1 to 3, holding the integers 0 to 2.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoImpositivo
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
        <System.Xml.Serialization.XmlEnumAttribute("3")>
        Item3
    End Enum

    ''' <summary>
    ''' Only one code, 02, is accepted on reading. Item02 holds 0, so even an unassigned field of
    ''' this type is written as 02.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoMoneda
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
    End Enum

    ''' <summary>
    ''' Codes 01 to 09 plus 99; Item01 to Item09 hold 0 to 8 and Item99 holds 9.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoMotivoAjuste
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
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum

    ''' <summary>
    ''' Two codes, F and J, written as their names; F holds 0.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoPersona
        F
        J
    End Enum

    ''' <summary>
    ''' Fifty-nine two-letter codes are written as their names, with AC holding 0 and ZN holding 58.
    ''' They are followed by six members named with a 1 suffix.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoVia
        AC
        AD
        AF
        AG
        AL
        AR
        AU
        AV
        BC
        BD
        BL
        BO
        CA
        CF
        CH
        CI
        CJ
        CL
        CM
        CN
        CO
        CR
        CS
        CT
        DI
        ED
        EN
        FC
        FI
        GL
        GR
        LG
        MA
        MU
        MZ
        NU
        OV
        PA
        PB
        PD
        PE
        PI
        PJ
        PL
        PO
        PQ
        PR
        PS
        PT
        PY
        PZ
        RA
        RD
        RS
        SD
        TR
        UR
        VI
        ZN
        ''' <summary>
        ''' AD1 through OV1 hold the integers 59 to 64 and take their XML text from XmlEnum rather
        ''' than from their names, so AD1 is written as AD.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("AD")>
        AD1
        <System.Xml.Serialization.XmlEnumAttribute("CJ")>
        CJ1
        <System.Xml.Serialization.XmlEnumAttribute("CH")>
        CH1
        <System.Xml.Serialization.XmlEnumAttribute("CT")>
        CT1
        <System.Xml.Serialization.XmlEnumAttribute("LG")>
        LG1
        <System.Xml.Serialization.XmlEnumAttribute("OV")>
        OV1
    End Enum

End Namespace
