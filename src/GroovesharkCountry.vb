''' <summary>
''' The country that getCountry answers and that the stream-key and token params carry.
''' </summary>
Public Class GroovesharkCountry
    Public ID As Long
    Public CC1 As Long
    Public CC2 As Long
    Public CC3 As Long
    Public CC4 As Long
    Public DMA As Long
    Public IPR As Long
End Class
