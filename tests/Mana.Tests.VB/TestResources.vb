Imports Mana.ShareModule

''' <summary>
''' Its full name, Mana.Tests.VB.TestResources, is the base name of TestResources.resx.
''' </summary>
Public Class TestResources
End Class

Public Enum EMColor
    <SRDescription(GetType(TestResources), "rRed")>
    red = 1
    blue = 2
End Enum
