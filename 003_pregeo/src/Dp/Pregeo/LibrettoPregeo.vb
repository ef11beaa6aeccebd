' Plain data record holding a name, an untyped description, two Boolean flags and four Double
' values including x, y and z.
Namespace Dp.Pregeo
Public Class LibrettoPregeo

    Public Property Nome As String
    ''' <summary>
    ''' Declared without As, so it holds Object and accepts any value.
    ''' </summary>
    Public Property Descrizione
    Public Property Hp As Double
    Public Property PuntoPlan As Boolean
    Public Property pv As Boolean
    Public Property x As Double
    Public Property y As Double
    Public Property z As Double

End Class
End Namespace
