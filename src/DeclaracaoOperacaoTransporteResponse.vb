' Models the reply to a transport operation declaration, with its identifier, check code, protocol
' and code. Only Mensagem uses MensagemConverter, which turns a string, a string array or array
' text into one newline-joined string. AvisoTransportador and message are read as plain strings.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class DeclaracaoOperacaoTransporteResponse

    Public Property IdOperacaoTransporte As String
    Public Property CodigoVerificador As String
    Public Property Protocolo As String
    Public Property Codigo As String

    <JsonConverter(GetType(MensagemConverter))>
    Public Property Mensagem As String
    Public Property AvisoTransportador As String
    ''' <summary>
    ''' Kept apart from Mensagem. Json.NET prefers an exact-case name match, so a "message" key
    ''' fills this property and skips the converter.
    ''' </summary>
    Public Property message As String

    Public Class MensagemConverter
        Inherits JsonConverter(Of String)

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As String, hasExistingValue As Boolean, serializer As JsonSerializer) As String
            Dim jToken = Newtonsoft.Json.Linq.JToken.Load(reader)

            Select Case jToken.Type
                Case JTokenType.Array
                    ' Suportar array
                    Dim lista = jToken.ToObject(Of List(Of String))()
                    ' A two-item array ["x","y"] is read as x, a line break, then y.
                    Return String.Join(vbNewLine, lista)
                Case JTokenType.String
                    ' Suportar string
                    Dim texto = jToken.ToObject(Of String)()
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
                    ' Any token that is neither an array nor a string, including null, reads as an
                    ' empty string.
                    Return String.Empty
            End Select
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As String, serializer As JsonSerializer)
            serializer.Serialize(writer, value)
        End Sub

    End Class

End Class
