' Holds numero, serie, sucesso, ciot fields and an erros text that the nested MensagemConverter
' builds from a JSON error array. Option Compare Text makes this file's string comparisons
' case-insensitive.
Option Compare Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class NDD_LoteOT
    Public Property numero As String
    Public Property serie As String
    Public Property sucesso As String

    ''' <summary>
    ''' Inside NDD_LoteOT, this name resolves to the nested converter below, not to the top-level
    ''' MensagemConverter in NDD_ErrosOLD.vb.
    ''' </summary>
    <JsonConverter(GetType(MensagemConverter))>
    Public Property erros As String

    Public Property ciot As String
    Public Property ciotCodVerificador As String

    Public Class MensagemConverter
        Inherits JsonConverter(Of String)

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
            Dim token = JToken.Load(reader)
            Dim resultado As String = ""

            ' Anything other than an array, including a plain string, yields an empty erros.
            If token.Type = JTokenType.Array Then
                For Each erro As JToken In token
                    ' CRLF goes before every item except the first, so no line break is left
                    ' trailing.
                    If resultado <> "" Then resultado &= vbCrLf
                    ' Each object item gives codigo and mensagem; for example {codigo:1, mensagem:x}
                    ' gives "Codigo: 1 - x". Any other item is added as its own text.
                    If erro.Type = JTokenType.Object Then
                        resultado &= "Codigo: " & Convert.ToString(erro("codigo")) & " - " & Convert.ToString(erro("mensagem"))
                    Else
                        resultado &= erro.ToString()
                    End If
                Next
            End If

            Return resultado
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            serializer.Serialize(writer, value)
        End Sub
    End Class

End Class
