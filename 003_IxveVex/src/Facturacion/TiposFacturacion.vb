' CNMC invoice-file (F1) schema classes, namespace http://localhost/elegibilidad, as xsd.exe writes them; only the types the existing pieces of this namespace refer to.

Namespace Facturacion

    ''' <summary>
    ''' Each member carries the exact text that is written to and read from XML, so neither the
    ''' member name nor its integer value appears in a document. When reading, XmlSerializer rejects
    ''' any text not listed here with an InvalidOperationException. The underlying integers run from
    ''' 0 in declaration order, so Item01 is 0 and Item11 is 10. Convert between a code and a member
    ''' through the attribute text, not with CInt.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoFactura
        ''' <summary>
        ''' An unassigned enum holds 0, which is this first member. A property of this type that is
        ''' never set therefore still writes "01" instead of being left out.
        ''' </summary>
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
    ''' No member has an XmlEnum attribute, so each one is written and matched by its declared name.
    ''' Matching is case-sensitive, and text in any other case fails to deserialize.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoFacturaRectificadora
        N
        R
        A
        B
    End Enum

    ''' <summary>
    ''' There are three codes, "01" to "03". Item01 is the zero value, so an unassigned property of
    ''' this type writes "01".
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoFacturacionATR
        <System.Xml.Serialization.XmlEnumAttribute("01")>
        Item01
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
        <System.Xml.Serialization.XmlEnumAttribute("03")>
        Item03
    End Enum

    ''' <summary>
    ''' The codes jump from "008" to "011", with no "009" or "010". After Item008 the integers stop
    ''' tracking the codes: Item011 is 8 and Item017 is 14. Any text outside the fifteen listed
    ''' codes fails to deserialize.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TarifaATR
        ''' <summary>
        ''' The codes are strings, so they keep their leading zeros. A document holding "1" or "01"
        ''' does not match "001".
        ''' </summary>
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
        ''' <summary>
        ''' Inserting a member above this one shifts the integer value of every member below it,
        ''' while the XML text stays the same. Any stored or compared integers would then map to
        ''' different codes.
        ''' </summary>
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
    ''' The codes have gaps: "10", "14", "21" to "32", "50" and others are absent. Because of this,
    ''' the integer values and the codes diverge early, and Item11 is 9. Only the attribute text is
    ''' compared against documents.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoConcepto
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
        ''' <summary>
        ''' This is the first gap. Item11 directly follows Item09, so it takes the integer value 9.
        ''' </summary>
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
        ''' <summary>
        ''' The sequence jumps from "20" to "33", and Item33 sits at position 18. Further gaps
        ''' follow at "50" and between each later block, so ordinals never line up with codes again.
        ''' </summary>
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
    End Enum

    ''' <summary>
    ''' These are single-digit codes, with "5" and "7" absent, so Item6 is 4 and Item8 is 5. A
    ''' document holding "5", "7" or a zero-padded "06" fails to read.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoDH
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
    ''' The codes are "01" to "05" plus "99". Item99 has the integer value 5, so comparing its
    ''' integer with 99 never matches.
    ''' </summary>
    <System.SerializableAttribute(),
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
        ''' <summary>
        ''' The text "99" is accepted only through this attribute. Removing the attribute would make
        ''' the serializer expect the member name instead.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("99")>
        Item99
    End Enum

    ''' <summary>
    ''' Members are written by their declared names, which are all valid identifiers, so no XmlEnum
    ''' text is needed for them to round-trip. The first-declared member is the value an unassigned
    ''' property writes.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum MagnitudMedida
        AE
        R1
        R2
        R3
        R4
        PM
        EP
    End Enum

    ''' <summary>
    ''' There are two codes. An unassigned property of this type writes "1", because Item1 is the
    ''' zero value.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum ModoControlPotencia
        <System.Xml.Serialization.XmlEnumAttribute("1")>
        Item1
        <System.Xml.Serialization.XmlEnumAttribute("2")>
        Item2
    End Enum

    ''' <summary>
    ''' The codes step by ten from "10" to "60", with "99" last. Item10 is 0 and Item99 is 6, so a
    ''' property of this type left unassigned writes "10".
    ''' </summary>
    <System.SerializableAttribute(),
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
    ''' Members serialize by name, exactly as declared and case-sensitively. TG is declared after
    ''' TT, out of alphabetical order. Sorting the list would change the integer values of TG, TI,
    ''' TP and TT but none of their XML text.
    ''' </summary>
    <System.SerializableAttribute(),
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
    ''' The codes cluster in blocks: "10", "20"-"22", "30"-"33", "40"-"43", "60"-"66" and "80"-"83".
    ''' The integer values are simply positions 0 to 22, so Item80 is 19.
    ''' </summary>
    <System.SerializableAttribute(),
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
        ''' <summary>
        ''' Item60 starts the second half of the list at integer value 12, which is unrelated to its
        ''' code.
        ''' </summary>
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
    ''' Members are written by name. The first-declared member is the zero value, so it is what an
    ''' unassigned property of this type serializes as.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoIdentificador
        NI
        NV
        OT
        PS
        NE
    End Enum

    ''' <summary>
    ''' There is only one member, so "02" is the only text accepted or produced. An unassigned
    ''' property already holds Item02, and a document with any other code fails to read.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://localhost/elegibilidad")>
    Public Enum TipoMoneda
        <System.Xml.Serialization.XmlEnumAttribute("02")>
        Item02
    End Enum

    ''' <summary>
    ''' The codes are "01" to "09" and "99". Item99 comes right after Item09, so its integer value
    ''' is 9.
    ''' </summary>
    <System.SerializableAttribute(),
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
End Namespace
