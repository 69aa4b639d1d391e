''' <summary>
''' Holds four values of the same type T in public fields; the parameterless constructor leaves
''' every field at T's default value.
''' </summary>
Public Class FourValue(Of T)
    Public mFirstValue As T
    Public mSecondValue As T
    Public mThreeValue As T
    Public mFourValue As T
    Public Sub New(ByVal pFirstValue As T, ByVal pSecondValue As T, ByVal pThreeValue As T, ByVal pFourValue As T)
        mFirstValue = pFirstValue
        mSecondValue = pSecondValue
        mThreeValue = pThreeValue
        mFourValue = pFourValue
    End Sub
    Public Sub New()
    End Sub
End Class
