' Holds three values of independent generic types in one object that implements IThreeValue.
' Opt-in member serialization means Newtonsoft.Json writes only the three properties marked
' JsonProperty, and the Serializable attribute also allows runtime serialization.
Imports Mana.Contracts.Share
Imports Newtonsoft.Json
''' <summary>
''' 三个参数
''' </summary>
''' <typeparam name="T1">第一个参数的类型</typeparam>
''' <typeparam name="T2">第二个参数的类型</typeparam>
''' <typeparam name="T3">第三个参数的类型</typeparam>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class ThreeParameter(Of T1, T2, T3)
  Implements IThreeValue(Of T1, T2, T3)

  <JsonProperty>
  Public Property mValue1 As T1 Implements IThreeValue(Of T1, T2, T3).mValue1
  <JsonProperty>
  Public Property mValue2 As T2 Implements IThreeValue(Of T1, T2, T3).mValue2
  <JsonProperty>
  Public Property mValue3 As T3 Implements IThreeValue(Of T1, T2, T3).mValue3

  ''' <summary>
  ''' Leaves each value at its type's default, such as Nothing or 0, so serializers can create the
  ''' object before setting its properties.
  ''' </summary>
  Sub New()
  End Sub

  Sub New(pValue1 As T1, pValue2 As T2, pValue3 As T3)
    mValue1 = pValue1
    mValue2 = pValue2
    mValue3 = pValue3
  End Sub
End Class
