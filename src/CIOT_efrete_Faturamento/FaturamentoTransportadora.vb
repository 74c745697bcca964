' Describes the two request bodies for looking up invoices over a date range: one filtered by an
' array of MatrizCNPJ values and one by an array of CNPJ values. Both inherit the token,
' integrator and version fields from Request. XmlSerializer writes those inherited elements before
' the ones declared here. The matching reply classes send the same filters back.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace CIOT_efrete_Faturamento

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
    Public Class FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest
        Inherits Request
        
        ''' <summary>
        ''' TipoData is nullable and nil-able, so it may be left unset. The replies use this same
        ''' enum type for their TipoData.
        ''' </summary>
        Private tipoDataField As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
        
        ''' <summary>
        ''' DataInicial is a plain Date, so it is always sent. Leaving it unset sends Date.MinValue
        ''' (0001-01-01T00:00:00) rather than omitting the start of the range.
        ''' </summary>
        Private dataInicialField As Date
        
        ''' <summary>
        ''' DataFinal is nullable, so Nothing goes out as an xsi:nil element instead of a date.
        ''' </summary>
        Private dataFinalField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' A Nothing array leaves the MatrizCNPJ element out entirely, while an empty array writes
        ''' an empty wrapper. Each entry becomes a child element named string.
        ''' </summary>
        Private matrizCNPJField() As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
        Public Property TipoData() As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
            Get
                Return Me.tipoDataField
            End Get
            Set
                Me.tipoDataField = value
            End Set
        End Property
        
        Public Property DataInicial() As Date
            Get
                Return Me.dataInicialField
            End Get
            Set
                Me.dataInicialField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> _
        Public Property DataFinal() As System.Nullable(Of Date)
            Get
                Return Me.dataFinalField
            End Get
            Set
                Me.dataFinalField = value
            End Set
        End Property
        
        Public Property MatrizCNPJ() As String()
            Get
                Return Me.matrizCNPJField
            End Get
            Set
                Me.matrizCNPJField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same layout as the MatrizCNPJ request, but it filters by CNPJ. It reuses the Transportadora
    ''' TipoData enum, so renaming or splitting that enum affects both requests.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9340.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.Xml.Serialization.XmlType([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
    Public Class FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest
        Inherits Request
        
        Private tipoDataField As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
        
        ''' <summary>
        ''' As in the other request, the non-nullable DataInicial is always written, so set it
        ''' before sending or the minimum date goes out.
        ''' </summary>
        Private dataInicialField As Date
        
        Private dataFinalField As System.Nullable(Of Date)
        
        Private cNPJField() As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoData() As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
            Get
                Return Me.tipoDataField
            End Get
            Set
                Me.tipoDataField = value
            End Set
        End Property
        
        Public Property DataInicial() As Date
            Get
                Return Me.dataInicialField
            End Get
            Set
                Me.dataInicialField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataFinal() As System.Nullable(Of Date)
            Get
                Return Me.dataFinalField
            End Get
            Set
                Me.dataFinalField = value
            End Set
        End Property
        
        Public Property CNPJ() As String()
            Get
                Return Me.cNPJField
            End Get
            Set
                Me.cNPJField = value
            End Set
        End Property
    End Class
    
End Namespace
