' Maps a query response from JSON with Newtonsoft.Json, keeping every field as a string. The erros
' field may arrive as an array of error objects or plain values. A nested converter flattens that
' array into one multi-line string.
Option Compare Text

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class NDD_ResponseConsultas


    Public Property cnpj As String
    Public Property numero As String
    Public Property ciotCodVerificador As String

    Public Property sucesso As String
    Public Property concluido As String
    Public Property guid As String
    Public Property codigo As String

    <JsonConverter(GetType(MensagemConverter))>
    Public Property erros As String


    Public Class MensagemConverter
        Inherits JsonConverter(Of String)

        ''' <summary>
        ''' Loads the whole token first. Any token that is not an array, including null or a plain
        ''' string, yields an empty string.
        ''' </summary>
        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
            Dim token As JToken = JToken.Load(reader)
            Dim mensagem As String = ""

            If token.Type = JTokenType.Array Then
                For Each item In token
                    ' Puts a CRLF only between entries, so the result has no leading or trailing
                    ' line break.
                    If mensagem <> "" Then
                        mensagem = mensagem & vbCrLf
                    End If

                    If item.Type = JTokenType.[Object] Then

                        ' Both the "codigo" and "mensagem" keys must be present, because a missing
                        ' key gives Nothing and ToString then fails. For example,
                        ' [{"codigo":"10","mensagem":"x","tipo":"E"},"y"] gives "codigo: 10. Erro:
                        ' x - E", a CRLF, then "y".
                        mensagem = mensagem & "codigo: " & item("codigo").ToString() & ". Erro: " & item("mensagem").ToString()
                        ' The "tipo" key is optional and is appended only when present.
                        If Not IsNothing(item("tipo")) Then
                            mensagem = mensagem & " - " & item("tipo").ToString()
                        End If
                    Else
                        mensagem = mensagem & item.ToString()
                    End If
                Next
            End If

            Return mensagem
        End Function

        ''' <summary>
        ''' Writes the flattened text back as a single JSON string, so the original array shape is
        ''' not restored.
        ''' </summary>
        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            serializer.Serialize(writer, value)
        End Sub
    End Class

End Class
