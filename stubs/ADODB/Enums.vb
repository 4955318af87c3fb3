' Stand-in for COM's ADO (ADODB): the enums and the Stream type that the suite names. Only the
' members the callers use are here.

Public Enum CursorLocationEnum
    adUseServer = 2
    adUseClient = 3
End Enum

Public Enum CursorTypeEnum
    adOpenUnspecified = -1
    adOpenDynamic = 2
End Enum

Public Enum LockTypeEnum
    adLockUnspecified = -1
    adLockPessimistic = 2
    adLockOptimistic = 3
End Enum

''' <summary>ADO's Stream: the suite declares one and calls none of its members.</summary>
Public Class Stream
End Class
