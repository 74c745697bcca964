' Builds a UTC offset string such as -03:00 from a stored offset and a daylight-saving flag.
Option Compare Text

Imports System.Security.Cryptography.X509Certificates
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Web
Imports System.Drawing

Imports CentralDranolix.Net
Imports System.IO.Compression
Imports RestSharp
Imports System.Web.Hosting
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Security.Permissions

Partial Public Class MDFE

#Region "SEFAZ"

#Region "Funções Auxiliares"

    Private Function FusoHorario(ByVal byHorarioVerao As Byte, ByVal byFusoHorario As String) As String
        'DESCOBRIR O FUSO HORÁRIO
        Dim strFuso As String = "-03:00"
        ' A blank offset becomes -03:00, or -02:00 for any nonzero flag; offsets of any length
        ' other than 6 keep the -03:00 default.
        If Trim(byFusoHorario) = "" Then
            If byHorarioVerao = 0 Then
                strFuso = "-03:00"
            Else
                strFuso = "-02:00"
            End If
        ElseIf Len(byFusoHorario) = 6 Then
            strFuso = byFusoHorario
            ' Only a flag of exactly 1 shifts the hour: for -04:00 the hour digits 04 become 3,
            ' and the string is rebuilt as -03:00 with the sign and minutes kept.
            If byHorarioVerao = 1 Then
                Dim intFuso As Long = CLng(Mid(byFusoHorario, 2, 2))
                intFuso -= 1
                strFuso = Mid(byFusoHorario, 1, 1) & Format(intFuso, "00") & Mid(byFusoHorario, 4, 3)
            End If
        End If
        Return strFuso
    End Function

#End Region


#End Region


End Class
