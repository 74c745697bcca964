' Models the reply to a correction of a transport operation, with DataRetificacao typed as a
' string rather than a date. Only Mensagem uses MensagemConverter, which reads a string, a string
' array or array text inside a string as one newline-joined string.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class RetificarOperacaoTransporteResponse

    Public Property CodigoIdentificacaoOperacao As String
    Public Property DataRetificacao As String
    Public Property Codigo As String

    <JsonConverter(GetType(MensagemConverter))>
    Public Property Mensagem As String

    Public Property Protocolo As String

    Public Class MensagemConverter
        Inherits JsonConverter(Of String)

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
            Dim jToken = Newtonsoft.Json.Linq.JToken.Load(reader)

            Select Case jToken.Type
                Case JTokenType.Array
                    ' Suportar array
                    Dim lista = jToken.ToObject(Of List(Of String))()
                    ' For example, ["a","b","c"] becomes three lines joined by vbNewLine.
                    Return String.Join(vbNewLine, lista)
                Case JTokenType.String
                    ' Suportar string
                    Dim texto = jToken.ToObject(Of String)()
                    ' Empty or whitespace-only text returns an empty string, not the original
                    ' blanks.
                    If String.IsNullOrWhiteSpace(texto) Then
                        Return String.Empty
                    ElseIf texto.Trim().StartsWith("[") Then
                        Try
                            Dim lista = JsonConvert.DeserializeObject(Of List(Of String))(texto)
                            Return String.Join(vbNewLine, lista)
                        Catch
                            Return texto
                        End Try
                    Else
                        Return texto
                    End If
                Case Else
                    ' Null and non-string values such as numbers give an empty string rather than
                    ' Nothing.
                    Return String.Empty
            End Select
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            ' Writes the flattened string as one JSON string. The array form is not rebuilt.
            serializer.Serialize(writer, value)
        End Sub

    End Class

End Class
