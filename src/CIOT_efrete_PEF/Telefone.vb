' Holds a phone number as two Integers, DDD and Numero, in the shared efrete objects namespace;
' Motorista1 uses it for Celular.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")> _
Public Class Telefone

    Private dDDField As Integer

    ''' <summary>
    ''' As an Integer, Numero holds values up to 2,147,483,647 and keeps no leading zeros.
    ''' </summary>
    Private numeroField As Integer

    Public Property DDD() As Integer
        Get
            Return Me.dDDField
        End Get
        Set
            Me.dDDField = Value
        End Set
    End Property

    Public Property Numero() As Integer
        Get
            Return Me.numeroField
        End Get
        Set
            Me.numeroField = Value
        End Set
    End Property
End Class

End Namespace
