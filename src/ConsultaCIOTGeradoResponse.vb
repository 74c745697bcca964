' Models the reply to a query for a generated CIOT. Both Codigo and Mensagem go through
' MensagemConverter, so either may arrive as a string, an array of strings, or array text inside a
' string. Each is read as one newline-joined string, and writing emits that string as is.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ConsultaCIOTGeradoResponse

    Public Property CodigoIdentificacaoOperacao As String

    ''' <summary>
    ''' This converter is shared with Mensagem, so a non-string code such as a number reads as an
    ''' empty string.
    ''' </summary>
    <JsonConverter(GetType(MensagemConverter))>
    Public Property Codigo As String

    <JsonConverter(GetType(MensagemConverter))>
    Public Property Mensagem As String

    Public Class MensagemConverter
        Inherits JsonConverter(Of String)

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
            Dim jToken = Newtonsoft.Json.Linq.JToken.Load(reader)

            Select Case jToken.Type
                Case JTokenType.Array
                    ' Suportar array
                    Dim lista = jToken.ToObject(Of List(Of String))()
                    Return String.Join(vbNewLine, lista)
                Case JTokenType.String
                    ' Suportar string
                    Dim texto = jToken.ToObject(Of String)()
                    ' Blank or whitespace-only text becomes an empty string.
                    If String.IsNullOrWhiteSpace(texto) Then
                        Return String.Empty
                    ElseIf texto.Trim().StartsWith("[") Then
                        Try
                            Dim lista = JsonConvert.DeserializeObject(Of List(Of String))(texto)
                            Return String.Join(vbNewLine, lista)
                        Catch
                            ' If text that starts with a bracket fails to parse, the raw text is
                            ' returned instead.
                            Return texto
                        End Try
                    Else
                        Return texto
                    End If
                Case Else
                    Return String.Empty
            End Select
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            serializer.Serialize(writer, value)
        End Sub

    End Class


End Class
