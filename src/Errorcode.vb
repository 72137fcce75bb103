''' <summary>
''' Error codes the service answers with.
''' </summary>
Public Enum Errorcode As Long
    Code0115 = 115
End Enum
