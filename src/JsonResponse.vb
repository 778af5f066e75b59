''' <summary>
''' What every response of the service carries beside its result: the header, and the fault when
''' the service refused the request.
''' </summary>
Public Interface IJsonResponse
    Property Header As JsonResponseHeader
    Property Fault As JsonResponseFault
End Interface
Public Class JsonResponseHeader
    Public session As String
End Class
Public Class JsonResponseFault
    Public code As Integer
    Public message As String
End Class
