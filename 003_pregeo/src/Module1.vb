''' <summary>
''' Two public values shared across the whole program, readable and writable from anywhere.
''' </summary>
Module Module1
    Public NumeroLibretto As String
    Public IDLibretto As Integer
End Module
