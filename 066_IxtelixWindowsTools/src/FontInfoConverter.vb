Imports System.IO
Imports System.Xml.Serialization

Public Module FontInfoConverter

    ''' <summary>
    ''' Trasforma lo stato di un FontInfo in stringa xml
    ''' </summary>
    ''' <param name="fontInfo"></param>
    Public Function ConvertToXmlString(fontInfo As FontInfo) As String
        ' A Nothing input or any serialization error returns Nothing; errors are not reported.
        Dim ris As String = Nothing

        If fontInfo Is Nothing Then
            Return ris
        End If

        Try
            Dim stream As New Xml.Serialization.XmlSerializer(GetType(FontInfo))

            Using s = New StringWriter()
                stream.Serialize(s, fontInfo)
                ris = s.ToString
            End Using
        Catch ex As Exception
        End Try

        Return ris
    End Function

    ''' <summary>
    ''' Genera un oggetto FontInfo a partire da una stringa xml
    ''' </summary>
    ''' <param name="xmlString"></param>
    Public Function GetFontInfoFromXmlString(xmlString As String) As FontInfo
        Dim fontInfo As FontInfo = Nothing
        ' Unlike ConvertToXmlString, nothing is caught here: a Nothing string or malformed XML
        ' throws. The attributes go through the string setters, which rebuild the typed values.
        Dim xsSubmit As New XmlSerializer(GetType(FontInfo))

        Using stream As New StringReader(xmlString)
            fontInfo = TryCast(xsSubmit.Deserialize(stream), FontInfo)
        End Using
        Return fontInfo
    End Function

End Module
