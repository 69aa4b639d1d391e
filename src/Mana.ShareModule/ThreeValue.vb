''' <summary>
''' Holds three values of the same type T in public fields; the parameterless constructor leaves all
''' three at T's default.
''' </summary>
Public Class ThreeValue(Of T)
    Public mFirstValue As T
    Public mSecondValue As T
    Public mThreeValue As T
    Public Sub New(ByVal pFirstValue As T, ByVal pSecondValue As T, ByVal pThreeValue As T)
        mFirstValue = pFirstValue
        mSecondValue = pSecondValue
        mThreeValue = pThreeValue
    End Sub
    Public Sub New()
    End Sub
End Class
