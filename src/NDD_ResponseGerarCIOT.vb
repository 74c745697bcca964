' Maps the JSON response returned when a CIOT is generated, keeping every field as a string. The
' erros field may arrive as an array of field errors or plain values. A nested converter joins
' that array into one string with one line per entry.
Option Compare Text

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class NDD_ResponseGerarCIOT

    Public Property sucesso As String
    Public Property guid As String
    Public Property codigo As String
    Public Property mensagem As String

    <JsonConverter(GetType(MensagemConverter))>
    Public Property erros As String

    Public Class MensagemConverter
        Inherits JsonConverter(Of String)

        ''' <summary>
        ''' Any token that is not an array, such as null or a plain string, produces an empty
        ''' string.
        ''' </summary>
        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
            Dim token As JToken = JToken.Load(reader)
            Dim mensagem As String = ""

            If token.Type = JTokenType.Array Then
                For Each item In token
                    ' A CRLF goes only between entries, never before the first one.
                    If mensagem <> "" Then
                        mensagem = mensagem & vbCrLf
                    End If

                    If item.Type = JTokenType.[Object] Then

                        ' Each object entry needs both "campo" and "mensagem", since a missing key
                        ' gives Nothing and ToString then fails. For example,
                        ' {"campo":"placa","mensagem":"invalida"} becomes "Campo: placa. Erro:
                        ' invalida".
                        mensagem = mensagem & "Campo: " & item("campo").ToString() & ". Erro: " & item("mensagem").ToString()
                        If Not IsNothing(item("tipo")) Then
                            mensagem = mensagem & " - " & item("tipo").ToString()
                        End If
                    Else
                        ' A non-object entry is appended as its own text.
                        mensagem = mensagem & item.ToString()
                    End If
                Next
            End If

            Return mensagem
        End Function

        ''' <summary>
        ''' Serializes the joined string as a plain JSON string rather than as an array.
        ''' </summary>
        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            serializer.Serialize(writer, value)
        End Sub
    End Class
End Class
