''' <summary>
''' One entry of the connection-string service's list: its Name ("Inside" or "Outside") and CNN.
''' </summary>
Public Class clsConnection
    Public Property Name As String
    Public Property CNN As String
End Class
