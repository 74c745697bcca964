' Breaks a Viagem's values into eleven members: four totals (TotalOperacao, TotalViagem,
' TotalDeAdiantamento, TotalDeQuitacao), Combustivel, Pedagio, Seguro, OutrosCreditos and
' OutrosDebitos, plus a justificativa string for each of the two outros amounts. Every amount is a
' plain Decimal and every property only stores its field, so no total is computed from the other
' amounts. Any relation between the totals and the other amounts is left to the caller.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
Public Class ViagemValores

    ''' <summary>
    ''' Each amount is a Decimal, so an amount left unset reads as 0, and a zero total cannot be
    ''' told apart from a missing one.
    ''' </summary>
    Private totalOperacaoField As Decimal

    Private totalViagemField As Decimal

    Private totalDeAdiantamentoField As Decimal

    Private totalDeQuitacaoField As Decimal

    ''' <summary>
    ''' Decimal holds base-10 cents exactly, so a caller adding 100.10 and 50.20 gets exactly
    ''' 150.30.
    ''' </summary>
    Private combustivelField As Decimal

    Private pedagioField As Decimal

    ''' <summary>
    ''' OutrosCreditos and JustificativaOutrosCreditos are independent: nothing here requires a
    ''' justificativa when the amount is non-zero, and a Nothing justificativa is omitted from the
    ''' XML.
    ''' </summary>
    Private outrosCreditosField As Decimal

    Private justificativaOutrosCreditosField As String

    Private seguroField As Decimal

    Private outrosDebitosField As Decimal

    Private justificativaOutrosDebitosField As String

    Public Property TotalOperacao() As Decimal
        Get
            Return Me.totalOperacaoField
        End Get
        Set
            Me.totalOperacaoField = Value
        End Set
    End Property

    Public Property TotalViagem() As Decimal
        Get
            Return Me.totalViagemField
        End Get
        Set
            Me.totalViagemField = Value
        End Set
    End Property

    Public Property TotalDeAdiantamento() As Decimal
        Get
            Return Me.totalDeAdiantamentoField
        End Get
        Set
            Me.totalDeAdiantamentoField = Value
        End Set
    End Property

    Public Property TotalDeQuitacao() As Decimal
        Get
            Return Me.totalDeQuitacaoField
        End Get
        Set
            Me.totalDeQuitacaoField = Value
        End Set
    End Property

    Public Property Combustivel() As Decimal
        Get
            Return Me.combustivelField
        End Get
        Set
            Me.combustivelField = Value
        End Set
    End Property

    Public Property Pedagio() As Decimal
        Get
            Return Me.pedagioField
        End Get
        Set
            Me.pedagioField = Value
        End Set
    End Property

    Public Property OutrosCreditos() As Decimal
        Get
            Return Me.outrosCreditosField
        End Get
        Set
            Me.outrosCreditosField = Value
        End Set
    End Property

    Public Property JustificativaOutrosCreditos() As String
        Get
            Return Me.justificativaOutrosCreditosField
        End Get
        Set
            Me.justificativaOutrosCreditosField = Value
        End Set
    End Property

    Public Property Seguro() As Decimal
        Get
            Return Me.seguroField
        End Get
        Set
            Me.seguroField = Value
        End Set
    End Property

    Public Property OutrosDebitos() As Decimal
        Get
            Return Me.outrosDebitosField
        End Get
        Set
            Me.outrosDebitosField = Value
        End Set
    End Property

    Public Property JustificativaOutrosDebitos() As String
        Get
            Return Me.justificativaOutrosDebitosField
        End Get
        Set
            Me.justificativaOutrosDebitosField = Value
        End Set
    End Property
End Class

End Namespace
