' Holds the Contratado of an operation, with a CpfOuCnpj and an RNTRC, both Long, in the
' ObterOperacaoTransporteObjects namespace. The class name ends in 1 while XmlType keeps the XML
' name Contratado, so it stays apart from the Contratado class used by
' AdicionarOperacaoTransporteRequest.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="Contratado", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class Contratado1

    Private cpfOuCnpjField As Long

    Private rNTRCField As Long

    Public Property CpfOuCnpj() As Long
        Get
            Return Me.cpfOuCnpjField
        End Get
        Set
            Me.cpfOuCnpjField = Value
        End Set
    End Property

    Public Property RNTRC() As Long
        Get
            Return Me.rNTRCField
        End Get
        Set
            Me.rNTRCField = Value
        End Set
    End Property
End Class

End Namespace
