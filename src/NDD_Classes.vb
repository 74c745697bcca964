' Classes here are property bags with explicit backing fields and no logic: each getter returns
' exactly what its setter last stored, with no conversion or validation. NDD_Valores, NDD_Veiculos
' and ND_FrotaPropria hold references to NDD_Despesas, NDD_CadastroVeiculo and NDD_Endereco, but
' none of them creates those objects, so each nested reference is Nothing until a caller assigns
' it. Origem and NDD_Viagens keep numbers, codes and coordinates as strings.
Imports System.Xml.Serialization

Public Class NDD_Valores
    Private _vlrFrete As Decimal
    Public Property vlrFrete() As Decimal
        Get
            Return Me._vlrFrete
        End Get
        Set(ByVal value As Decimal)
            Me._vlrFrete = value
        End Set
    End Property
    ''' <summary>
    ''' An Int32 defaults to 0, so a tipoRateio that was never set cannot be told apart from one
    ''' explicitly set to 0.
    ''' </summary>
    Private _tipoRateio As Int32
    Public Property tipoRateio() As Int32
        Get
            Return Me._tipoRateio
        End Get
        Set(ByVal value As Int32)
            Me._tipoRateio = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until assigned, so code that reads despesas.anything must check for Nothing first.
    ''' </summary>
    Private _despesas As NDD_Despesas
    Public Property despesas() As NDD_Despesas
        Get
            Return Me._despesas
        End Get
        Set(ByVal value As NDD_Despesas)
            Me._despesas = value
        End Set
    End Property
End Class

Public Class NDD_Veiculos
    Private _placa As String
    Public Property placa() As String
        Get
            Return Me._placa
        End Get
        Set(ByVal value As String)
            Me._placa = value
        End Set
    End Property
    Private _RNTRCTransportador As String
    Public Property RNTRCTransportador() As String
        Get
            Return Me._RNTRCTransportador
        End Get
        Set(ByVal value As String)
            Me._RNTRCTransportador = value
        End Set
    End Property
    ''' <summary>
    ''' Like tipoRateio, eixos reads as 0 when never set.
    ''' </summary>
    Private _eixos As Int32
    Public Property eixos() As Int32
        Get
            Return Me._eixos
        End Get
        Set(ByVal value As Int32)
            Me._eixos = value
        End Set
    End Property
    ''' <summary>
    ''' No NDD_CadastroVeiculo is created here; cadastro stays Nothing unless a caller supplies one.
    ''' </summary>
    Private _cadastro As NDD_CadastroVeiculo
    Public Property cadastro() As NDD_CadastroVeiculo
        Get
            Return Me._cadastro
        End Get
        Set(ByVal value As NDD_CadastroVeiculo)
            Me._cadastro = value
        End Set
    End Property
End Class

Public Class NDD_Viagens
    ''' <summary>
    ''' Typed as Object, rota accepts any value without checks, so readers must test and cast its
    ''' runtime type before use.
    ''' </summary>
    Private _rota As Object
    Public Property rota() As Object
        Get
            Return Me._rota
        End Get
        Set(ByVal value As Object)
            Me._rota = value
        End Set
    End Property
    ''' <summary>
    ''' Quantities are kept as text, so no parsing happens here and any non-numeric value is stored
    ''' unchanged.
    ''' </summary>
    Private _quantidadeCarga As String
    Public Property quantidadeCarga() As String
        Get
            Return Me._quantidadeCarga
        End Get
        Set(ByVal value As String)
            Me._quantidadeCarga = value
        End Set
    End Property

    ''' <summary>
    ''' [String] is the escaped form of the String keyword and names the same type as String in the
    ''' other properties.
    ''' </summary>
    Private _quantidadeViagens As [String]
    Public Property quantidadeViagens() As [String]
        Get
            Return Me._quantidadeViagens
        End Get
        Set(ByVal value As [String])
            Me._quantidadeViagens = value
        End Set
    End Property

    Private _codigoSH As [String]
    Public Property codigoSH() As [String]
        Get
            Return Me._codigoSH
        End Get
        Set(ByVal value As [String])
            Me._codigoSH = value
        End Set
    End Property

    Private _totalKm As [String]
    Public Property totalKm() As [String]
        Get
            Return Me._totalKm
        End Get
        Set(ByVal value As [String])
            Me._totalKm = value
        End Set
    End Property

    ''' <summary>
    ''' This empty constructor does the same as the default one, leaving every field Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
End Class


Public Class ND_FrotaPropria

    ''' <summary>
    ''' One field holds either a CNPJ or a CPF; nothing here checks which, or its length or format.
    ''' </summary>
    Private _CnpjCpfContratante As String
    Public Property CnpjCpfContratante() As String
        Get
            Return Me._CnpjCpfContratante
        End Get
        Set(ByVal value As String)
            Me._CnpjCpfContratante = value
        End Set
    End Property

    Private _RntrcContratante As String
    Public Property RntrcContratante() As String
        Get
            Return Me._RntrcContratante
        End Get
        Set(ByVal value As String)
            Me._RntrcContratante = value
        End Set
    End Property

    Private _NomeContratante As String
    Public Property NomeContratante() As String
        Get
            Return Me._NomeContratante
        End Get
        Set(ByVal value As String)
            Me._NomeContratante = value
        End Set
    End Property

    ''' <summary>
    ''' endereco is never created here, so it is Nothing until assigned.
    ''' </summary>
    Private _endereco As NDD_Endereco
    Public Property endereco() As NDD_Endereco
        Get
            Return Me._endereco
        End Get
        Set(ByVal value As NDD_Endereco)
            Me._endereco = value
        End Set
    End Property
End Class

Public Class Origem

    Private _CodigoMunicipioOrigem As String
    Public Property CodigoMunicipioOrigem() As String
        Get
            Return Me._CodigoMunicipioOrigem
        End Get
        Set(ByVal value As String)
            Me._CodigoMunicipioOrigem = value
        End Set
    End Property

    Private _CepOrigem As String
    Public Property CepOrigem() As String
        Get
            Return Me._CepOrigem
        End Get
        Set(ByVal value As String)
            Me._CepOrigem = value
        End Set
    End Property

    ''' <summary>
    ''' Coordinates are strings, so the decimal separator and precision are whatever the caller
    ''' stored.
    ''' </summary>
    Private _LatitudeOrigem As String
    Public Property LatitudeOrigem() As String
        Get
            Return Me._LatitudeOrigem
        End Get
        Set(ByVal value As String)
            Me._LatitudeOrigem = value
        End Set
    End Property

    Private _LongitudeOrigem As String
    Public Property LongitudeOrigem() As String
        Get
            Return Me._LongitudeOrigem
        End Get
        Set(ByVal value As String)
            Me._LongitudeOrigem = value
        End Set
    End Property
End Class
