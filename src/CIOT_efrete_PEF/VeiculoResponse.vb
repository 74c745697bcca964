' Holds a vehicle's Placa and its FazParteDaFrota flag in the ObterVinculoParaTransporteObjects
' namespace.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterVinculoParaTransporteObjects")> _
Public Class VeiculoResponse

    Private placaField As String

    ''' <summary>
    ''' A plain Boolean: it cannot be absent, so a missing value and an explicit False both read as
    ''' False.
    ''' </summary>
    Private fazParteDaFrotaField As Boolean

    Public Property Placa() As String
        Get
            Return Me.placaField
        End Get
        Set
            Me.placaField = Value
        End Set
    End Property

    Public Property FazParteDaFrota() As Boolean
        Get
            Return Me.fazParteDaFrotaField
        End Get
        Set
            Me.fazParteDaFrotaField = Value
        End Set
    End Property
End Class
End Namespace
