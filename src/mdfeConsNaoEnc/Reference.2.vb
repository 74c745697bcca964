Namespace mdfeConsNaoEnc

    ''' <summary>
    ''' Signature for handlers of the mdfeConsNaoEnc completion event, taking sender and event
    ''' arguments.
    ''' </summary>
    Public Delegate Sub mdfeConsNaoEncCompletedEventHandler(ByVal sender As Object, ByVal e As mdfeConsNaoEncCompletedEventArgs)

End Namespace
