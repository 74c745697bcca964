' Turns an error mensagem that arrives as a JSON string, a string array, or a string holding a
' JSON array into one CRLF-joined text. The JsonConverter attribute on mensagem makes
' Newtonsoft.Json route that property through ReadJson, and WriteJson writes the string back
' unchanged.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Public Class NDD_ErrosOLD
    Public Property codigo As String

    <JsonConverter(GetType(MensagemConverter))>
    Public Property mensagem As String

End Class

Public Class MensagemConverter
    Inherits JsonConverter(Of String)

    Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
        Dim token = JToken.Load(reader)

        Select Case token.Type
            Case JTokenType.Array
                ' Se é um array, junta os itens com quebras de linha
                Dim lista = token.ToObject(Of List(Of String))()
                ' For example ["a","b"] becomes a and b on separate lines.
                Return String.Join(vbCrLf, lista)

            Case JTokenType.String
                Dim texto = token.ToObject(Of String)()

                ' Verifica se é um array em formato de string (ex.: ["erro1","erro2"])
                If String.IsNullOrWhiteSpace(texto) Then
                    Return String.Empty
                ElseIf texto.Trim().StartsWith("[") Then
                    Try
                        Dim lista = JsonConvert.DeserializeObject(Of List(Of String))(texto)
                        Return String.Join(vbCrLf, lista)
                    Catch
                        Return texto ' Se não conseguir desserializar, retorna o texto original
                    End Try
                Else
                    Return texto
                End If

            Case Else
                ' Numbers, objects and booleans all collapse to an empty string.
                Return String.Empty
        End Select
    End Function

    Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
        serializer.Serialize(writer, value)
    End Sub
End Class
