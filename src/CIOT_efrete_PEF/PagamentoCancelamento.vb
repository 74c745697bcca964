' Records whether a payment was cancelled and, if so, the motivo, date and solicitante; Pagamento4
' holds one in its Cancelado property.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class PagamentoCancelamento

    ''' <summary>
    ''' EstaCancelado is the only field that cannot be absent. Motivo and Solicitante may be Nothing
    ''' and DataCancelamento may be empty, and nothing here requires them to be filled when
    ''' EstaCancelado is True.
    ''' </summary>
    Private estaCanceladoField As Boolean

    Private motivoField As String

    Private dataCancelamentoField As System.Nullable(Of Date)

    Private solicitanteField As String

    Public Property EstaCancelado() As Boolean
        Get
            Return Me.estaCanceladoField
        End Get
        Set
            Me.estaCanceladoField = Value
        End Set
    End Property

    Public Property Motivo() As String
        Get
            Return Me.motivoField
        End Get
        Set
            Me.motivoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property DataCancelamento() As System.Nullable(Of Date)
        Get
            Return Me.dataCancelamentoField
        End Get
        Set
            Me.dataCancelamentoField = Value
        End Set
    End Property

    Public Property Solicitante() As String
        Get
            Return Me.solicitanteField
        End Get
        Set
            Me.solicitanteField = Value
        End Set
    End Property
End Class

End Namespace
