' Carries a kind (a TipoAbonoDeQuebra1 value) and an amount for XmlSerializer, mapped to the XML
' type name AbonoDeQuebra in the ObterOperacaoTransporteObjects namespace; NotaFiscal6 holds one
' in its AbonoDeQuebra property.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="AbonoDeQuebra", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class AbonoDeQuebra1

    Private tipoField As TipoAbonoDeQuebra1

    ''' <summary>
    ''' Decimal has no empty state, so an abono whose Valor was never set reads as 0 rather than as
    ''' absent.
    ''' </summary>
    Private valorField As Decimal

    Public Property Tipo() As TipoAbonoDeQuebra1
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = Value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return Me.valorField
        End Get
        Set
            Me.valorField = Value
        End Set
    End Property
End Class

End Namespace
