' Pairs two values of independent generic types in public fields, and opt-in JSON serialization
' writes only the two marked fields.
Imports Newtonsoft.Json

<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class TwoParameter(Of T1, T2)
      <JsonProperty>
      Public mValue1 As T1

      <JsonProperty>
      Public mValue2 As T2

  Sub New()
  End Sub

  Sub New(pValue1 As T1, pValue2 As T2)
          mValue1 = pValue1
          mValue2 = pValue2
  End Sub
  End Class
