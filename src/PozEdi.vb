''' <summary>
''' One position of an EDI file: the code, its summed quantity and the line written for it.
''' </summary>
Public Class PozEdi
    Public Kod As String
    Public Ilosc As Decimal
    Public LiniaTxt As String
End Class
