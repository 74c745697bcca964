' Holds the Motorista of an operation in the ObterOperacaoTransporteObjects namespace under the
' XML type name Motorista: a CpfOuCnpj number and a Celular whose Telefone type belongs to the
' shared efrete objects namespace.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="Motorista", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class Motorista1

    Private cpfOuCnpjField As Long

    ''' <summary>
    ''' When this is Nothing, no Celular element is written.
    ''' </summary>
    Private celularField As Telefone

    Public Property CpfOuCnpj() As Long
        Get
            Return Me.cpfOuCnpjField
        End Get
        Set
            Me.cpfOuCnpjField = Value
        End Set
    End Property

    Public Property Celular() As Telefone
        Get
            Return Me.celularField
        End Get
        Set
            Me.celularField = Value
        End Set
    End Property
End Class

End Namespace
