Imports Mana.Contracts.Share
Imports Newtonsoft.Json

''' <summary>
''' Handle result whose status is EMNextStep and whose value is an Integer.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class HandleResult
    Inherits InfoResultBase(Of EMHandleResult, EMNextStep, Integer)
End Class

''' <summary>
''' Handle result whose status is an Integer and whose value is TValue.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class HandleResult(Of TValue)
    Inherits InfoResultBase(Of EMHandleResult, Integer, TValue)
End Class
