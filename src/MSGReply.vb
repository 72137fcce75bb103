Namespace MSGReply

    ''' <summary>
    ''' The JSON reply of the SMS gateway.
    ''' </summary>
    Public Class Reply
    End Class

End Namespace
