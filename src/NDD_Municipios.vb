Public Class NDD_Municipios
    ''' <summary>
    ''' A missing code deserializes as 0 rather than failing.
    ''' </summary>
    Public Property codigoIbge As Integer 'municipio de referencia para pedagio
End Class
