Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace Global.Utilidades.Cadenas.XmlUtiles

    ''' <summary>
    ''' Turns objects into XML text and back with the serializer the caller built for their type.
    ''' The text carries the declaration of the encoding it was written with (UTF-8 unless given).
    ''' </summary>
    Public Class XmlHelper

        Public Function Deserialize(ByVal Serializer As XmlSerializer, ByVal xml As String) As Object
            Using reader As New StringReader(xml)
                Return Serializer.Deserialize(reader)
            End Using
        End Function

        Public Function Serialize(ByVal Serializer As XmlSerializer, ByVal objToSerialize As Object) As String
            Return Serialize(Serializer, objToSerialize, Encoding.UTF8)
        End Function

        Public Function Serialize(ByVal Serializer As XmlSerializer, ByVal objToSerialize As Object, ByVal EncodingMode As Encoding) As String
            Using writer As New MemoryStream
                Using sw As New StreamWriter(writer, EncodingMode, 1024, True)
                    Serializer.Serialize(sw, objToSerialize)
                End Using
                writer.Position = 0
                Using reader As New StreamReader(writer, EncodingMode)
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Function

    End Class

End Namespace
