Imports System.IO
Imports System.Runtime.Serialization
Imports SybeVio.SybeVioWS

Public Class DataContractTests

    <Fact>
    Public Sub DtoRgpdXmlWithANestedCourseRoundTripsWithTheServiceNames()
        Dim curso As New DtoRgpdCurso With {.Codigo = "0001", .Horas = "20", .TituloCurso = "Protección de datos"}
        Dim contrato As New DtoRgpdContrato With {.Id = "7", .NombreContrato = "Formación", .LstCursos = {curso}}
        Dim doc As New DtoRgpdXml With {.CteNombre = "Cliente", .idPlantilla = "P1", .LstContratos = {contrato}}
        ' The serializer is created for the root type only; the contract and course types are
        ' reached through LstContratos and LstCursos.
        Dim ser As New DataContractSerializer(GetType(DtoRgpdXml))
        Dim ms As New MemoryStream()
        ser.WriteObject(ms, doc)

        ms.Position = 0
        Dim xml = XElement.Load(ms)
        ' Every level, nested ones included, is expected in this single namespace, so the path
        ' below uses one prefix throughout.
        Dim dto As XNamespace = "http://schemas.datacontract.org/2004/07/TCPublicacionesPublic.rgpd.DTO"
        Assert.Equal(dto + "DtoRgpdXml", xml.Name)
        Assert.Equal("Protección de datos", xml.Element(dto + "LstContratos").Element(dto + "DtoRgpdContrato").Element(dto + "LstCursos").Element(dto + "DtoRgpdCurso").Element(dto + "TituloCurso").Value)

        ' XElement.Load left the stream at its end, so it is rewound again before ReadObject.
        ms.Position = 0
        Dim copia = DirectCast(ser.ReadObject(ms), DtoRgpdXml)
        Assert.Equal("Cliente", copia.CteNombre)
        Assert.Equal("P1", copia.idPlantilla)
        Assert.Equal("20", copia.LstContratos(0).LstCursos(0).Horas)
    End Sub

End Class
