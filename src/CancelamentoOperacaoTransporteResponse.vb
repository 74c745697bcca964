' Models the reply to a cancellation call. Mensagem passes through MensagemConverter, so a JSON
' string or a JSON array of strings is read as one multi-line string. Writing emits that flat
' string, so the array shape is not restored.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class CancelamentoOperacaoTransporteResponse

    Public Property CodigoIdentificacaoOperacao As String
    Public Property DataCancelamento As Date?
    Public Property Protocolo As String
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
                    ' Elements are joined with a newline, so ["a","b"] becomes a, a line break,
                    ' then b.
                    Return String.Join(vbNewLine, lista)
                Case JTokenType.String
                    ' Suportar string
                    Dim texto = jToken.ToObject(Of String)()
                    If String.IsNullOrWhiteSpace(texto) Then
                        Return String.Empty
                    ElseIf texto.Trim().StartsWith("[") Then
                        Try
                            ' Covers an array sent as text inside a string. It is parsed and
                            ' joined like a real array.
                            Dim lista = JsonConvert.DeserializeObject(Of List(Of String))(texto)
                            Return String.Join(vbNewLine, lista)
                        Catch
                            ' Bracketed text that is not a valid string list, such as "[pending",
                            ' is returned unchanged.
                            Return texto
                        End Try
                    Else
                        Return texto
                    End If
                Case Else
                    ' Null, numbers and objects give an empty string rather than Nothing.
                    Return String.Empty
            End Select
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            serializer.Serialize(writer, value)
        End Sub

    End Class

End Class
