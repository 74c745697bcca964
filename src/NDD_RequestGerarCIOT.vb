''' <summary>
''' Groups the ide, carga, transp, valores and rota sections with a veiculos list, which the
''' constructor starts empty.
''' </summary>
Public Class NDD_RequestGerarCIOT

    Public Property ide As NDD_Ide
    Public Property carga As NDD_Carga
    Public Property transp As NDD_Transp

    Public Property veiculos As List(Of NDD_Veiculos)

    Public Property valores As NDD_Valores
    Public Property rota As NDD_Rota

    Sub New()
        veiculos = New List(Of NDD_Veiculos)
    End Sub
End Class
