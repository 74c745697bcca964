' Groups bank details (InstituicaoBancaria, Agencia and Conta) in the objects namespace; Viagem
' and Pagamento4 both refer to this one type.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
Public Class InformacoesBancarias

    ''' <summary>
    ''' All three are strings, so codes keep leading zeros and check digits exactly as typed; a
    ''' Nothing value is left out of the XML rather than written as nil.
    ''' </summary>
    Private instituicaoBancariaField As String

    Private agenciaField As String

    Private contaField As String

    Public Property InstituicaoBancaria() As String
        Get
            Return Me.instituicaoBancariaField
        End Get
        Set
            Me.instituicaoBancariaField = Value
        End Set
    End Property

    Public Property Agencia() As String
        Get
            Return Me.agenciaField
        End Get
        Set
            Me.agenciaField = Value
        End Set
    End Property

    Public Property Conta() As String
        Get
            Return Me.contaField
        End Get
        Set
            Me.contaField = Value
        End Set
    End Property
End Class

End Namespace
