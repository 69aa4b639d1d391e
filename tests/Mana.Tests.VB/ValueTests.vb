Imports System.Reflection
Imports Mana.ShareModule
Imports Xunit

''' <summary>
''' The value holders, EnumHelper, AssemblyHelper and PropertyInfoHelper.
''' </summary>
Public Class ValueTests
    <Fact>
    Sub queueKeepsTheLastTwoValues()
        ' After pushes of 1, 2 and 3 the oldest value is gone: mFirstValue is 2 and mSecondValue
        ' is 3.
        Dim lQueue As New TwoQueueValue(Of Integer)
        lQueue.push(1)
        lQueue.push(2)
        lQueue.push(3)
        Assert.Equal(2, lQueue.mFirstValue)
        Assert.Equal(3, lQueue.mSecondValue)
    End Sub

    <Fact>
    Sub valueObjectsCompareNumbersByValueAndTextOrdinally()
        Assert.True(New ValueObject(Of Double)("a", 1.2).CompareTo(New ValueObject(Of Double)("b", 1.0)) > 0)
        Assert.False(New ValueObject(Of Double)("a", 1.2).Equals(New ValueObject(Of Double)("b", 1.0)))
        Assert.True(New ValueObject(Of Integer)("a", 5).CompareTo(New ValueObject(Of Integer)("b", 2)) > 0)
        Assert.True(New ValueObject(Of Long)("a", -3000000000L).CompareTo(New ValueObject(Of Long)("b", 0L)) < 0)
        ' A Nothing string sorts after any text: Nothing against "x" gives 1 and the reverse gives
        ' -1; comparing with a Nothing object gives -1.
        Assert.Equal(1, New ValueObject(Of String)("a", Nothing).CompareTo(New ValueObject(Of String)("b", "x")))
        Assert.Equal(-1, New ValueObject(Of String)("a", "x").CompareTo(New ValueObject(Of String)("b", Nothing)))
        ' Text values compare by the value, not the item text: the value "b" against "a" is
        ' greater.
        Assert.True(New ValueObject(Of String)("a", "b").CompareTo(New ValueObject(Of String)("b", "a")) > 0)
        Assert.Equal(-1, New ValueObject(Of String)("a", "b").CompareTo(Nothing))
        Dim lList As New List(Of ValueObject(Of Integer)) From {New ValueObject(Of Integer)("b", 1), New ValueObject(Of Integer)("a", 2)}
        ' compareByText orders by text, so the item "a" with value 2 comes first; ToString gives
        ' the text.
        lList.Sort(AddressOf ValueObject(Of Integer).compareByText)
        Assert.Equal("a", lList(0).ToString())
        Dim lObject As New ValueObject("t", 1)
        ' text and theValue write the same data that is read back as mText and mValue.
        lObject.text = "u"
        lObject.theValue = 2
        Assert.Equal("u", lObject.mText)
        Assert.Equal(2, lObject.mValue)
    End Sub

    <Fact>
    Sub eventArgsCarryTheirValuesAndEmptyIsNewEachTime()
        ' empty builds a new instance on each read.
        Assert.NotSame(TEventArg(Of Integer).empty, TEventArg(Of Integer).empty)
        Assert.NotSame(TEventArg(Of Integer, String).empty, TEventArg(Of Integer, String).empty)
        Assert.Equal("a", New TEventArg(Of Integer, String)(1, "a").mArg2)
        Assert.Equal(3, New TEventArg(Of Integer)(3).mArg)
        Assert.Equal("x", New OneTEventArgs(Of String)("x").m)
    End Sub

    <Fact>
    Sub enumMembersWithDescriptionsBecomeValueObjects()
        ' Only members carrying SRDescription are listed, so blue is left out and red gets its
        ' resource text "Red"; a non-enum type argument throws TypeLoadException.
        Dim lList As List(Of ValueObject(Of EMColor)) = EnumHelper.getValueDescriptionList(Of EMColor)()
        Assert.Single(lList)
        Assert.Equal(EMColor.red, lList(0).mValue)
        Assert.Equal("Red", lList(0).mText)
        Assert.Throws(Of TypeLoadException)(Sub() EnumHelper.getValueDescriptionList(Of Integer)())
    End Sub

    <Fact>
    Sub assemblyTitleAndProductAreTheCallers()
        ' Both values are those of the test assembly itself.
        Assert.Equal("Mana.Tests.VB", AssemblyHelper.getAssemblyTitle())
        Assert.Equal("Mana.Tests.VB", AssemblyHelper.getAssemblyProduct())
    End Sub

    ''' <summary>
    ''' These properties are the targets that writePropertyValue sets through reflection below.
    ''' </summary>
    Public Property mCount As Integer
    Public Property mRate As Double?
    Public Property mName As String

    <Fact>
    Sub propertyValuesAreConvertedToThePropertyType()
        ' The string "3" is converted to Integer, Nothing written to a Double? property reads back
        ' as 0.0, and a string is stored as is.
        PropertyInfoHelper.writePropertyValue(GetType(ValueTests).GetProperty("mCount"), Me, "3", Nothing)
        Assert.Equal(3, mCount)
        PropertyInfoHelper.writePropertyValue(GetType(ValueTests).GetProperty("mRate"), Me, Nothing, Nothing)
        Assert.Equal(0.0, mRate)
        PropertyInfoHelper.writePropertyValue(GetType(ValueTests).GetProperty("mName"), Me, "n", Nothing)
        Assert.Equal("n", mName)
    End Sub
End Class
