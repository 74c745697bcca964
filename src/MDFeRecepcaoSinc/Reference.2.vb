Namespace MDFeRecepcaoSinc

    ''' <summary>
    ''' Signature for handlers of the mdfeRecepcao completion event, taking sender and
    ''' mdfeRecepcaoCompletedEventArgs.
    ''' </summary>
    Public Delegate Sub mdfeRecepcaoCompletedEventHandler(ByVal sender As Object, ByVal e As mdfeRecepcaoCompletedEventArgs)

End Namespace
