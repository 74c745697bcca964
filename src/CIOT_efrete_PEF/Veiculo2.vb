' Holds one vehicle's Placa as a string under the XML type name Veiculo in the
' ObterOperacaoTransporteObjects namespace, kept apart from the Veiculo class used by
' AdicionarOperacaoTransporteRequest.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="Veiculo", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class Veiculo2

    Private placaField As String

    Public Property Placa() As String
        Get
            Return Me.placaField
        End Get
        Set
            Me.placaField = Value
        End Set
    End Property
End Class

End Namespace
