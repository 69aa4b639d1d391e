Imports Mana.Contracts.Share
Imports Mana.ShareModule
Imports Newtonsoft.Json
Imports Xunit

''' <summary>
''' Progress, info text, extra data and the JSON form of results and parameters.
''' </summary>
Public Class InfoTests
#Disable Warning BC40008
    ''' <summary>
    ''' The constructor arguments are outcome, info, max and start step; addStep adds to mStep, caps
    ''' it at mMax and raises eArrive when the cap is reached.
    ''' </summary>
    <Fact>
    Sub addStepClampsAtMaxAndRaisesArriveThere()
        Dim lProgress As New NextStepResult(EMEndContinue.resultContinue, "p", 10, 2)
        Dim lArrived As Integer = 0
        AddHandler lProgress.eArrive, Sub(sender, e) lArrived += 1
        ' 2 + 5 = 7 is below the maximum 10, so mStep is 7 and eArrive has not fired.
        lProgress.addStep(5)
        Assert.Equal(7, lProgress.mStep)
        Assert.Equal(0, lArrived)
        ' 7 + 5 = 12 passes 10, so mStep is held at 10 and eArrive fires once.
        lProgress.addStep(5)
        Assert.Equal(10, lProgress.mStep)
        Assert.Equal(1, lArrived)
        ' Passing EMEndContinue.mContinue stores resultContinue in mResult.
        Dim lTyped As New NextStepResult(Of String)(EMEndContinue.mContinue, "load rows", 8, 1)
        Assert.Equal(EMEndContinue.resultContinue, lTyped.mResult)
        Assert.Equal("load rows", lTyped.mInfo)
        Assert.Equal(8, lTyped.mMax)
        Assert.Equal(1, lTyped.mStep)
    End Sub
#Enable Warning BC40008

    <Fact>
    Sub infoTextIsJoinedWithLineBreaksOnlyBetweenPieces()
        ' Starting from empty info: appendInfoLine("B") gives "B" with no leading break,
        ' insertInfoLine("A") puts "A" and a break before it, appendInfo("b") adds to the same
        ' last line, and insertInfo(">") prefixes without a break.
        Dim lResult As SuccessFailResult = SuccessFailResult.createDoNothing()
        lResult.appendInfoLine("B")
        lResult.insertInfoLine("A")
        lResult.appendInfo("b")
        lResult.insertInfo(">")
        Assert.Equal(">A" & vbCrLf & "Bb", lResult.mInfo)
        ' mSubListInfo follows the same rule: "x", then "y" and "z" appended on new lines, and
        ' inserting an empty string adds no break.
        lResult.insertSubListInfoLine("x")
        lResult.appendSubListInfoLine("y")
        lResult.appendSubListInfoLine("z")
        lResult.insertSubListInfoLine("")
        Assert.Equal("x" & vbCrLf & "y" & vbCrLf & "z", lResult.mSubListInfo)
    End Sub

    <Fact>
    Sub extraDataTravelsWithTheResult()
        Dim lResult As SuccessFailResult(Of String) = SuccessFailResult(Of String).createFail("Load", New TimeoutException("timeout"))
        ' A missing key returns the supplied default "d".
        Assert.Equal("d", lResult.getExtend("k", "d"))
        ' A key stored with Nothing counts as present, so Nothing comes back instead of the
        ' default, and adding the same key again throws ArgumentException.
        lResult.addExtend("k", Nothing)
        Assert.Null(lResult.getExtend("k", "d"))
        Assert.Throws(Of ArgumentException)(Sub() lResult.addExtend("k", 2))
        lResult.setCustomData(42)
        Assert.Equal(42, lResult.getCustomData(Of Integer)())
        ' getExceptionInfo is the exception message; for a plain failure it is an empty string and
        ' getInfoWithException is just the info, "Load", with no colon.
        Assert.Equal("timeout", lResult.getExceptionInfo())
        Assert.Equal("Load:timeout:timeout", lResult.getInfoWithException())
        Dim lPlain As SuccessFailResult = SuccessFailResult.createFail("Load")
        Assert.Equal(String.Empty, lPlain.getExceptionInfo())
        Assert.Equal("Load", lPlain.getInfoWithException())
    End Sub

    <Fact>
    Sub jsonKeepsOnlyTheOptInMembers()
        Dim lResult As SuccessFailResult(Of String) = SuccessFailResult(Of String).createSuccess("v", EMNextStep.nextRetry)
        lResult.mInfo = "i"
        lResult.mMsgShowed = True
        lResult.mMax = 3
        ' mMsgShowed is left out of the JSON, so it comes back False while result, status, value,
        ' info and mMax survive the round trip.
        Dim lJson As String = JsonConvert.SerializeObject(lResult)
        Assert.DoesNotContain("mMsgShowed", lJson)
        Dim lBack As SuccessFailResult(Of String) = JsonConvert.DeserializeObject(Of SuccessFailResult(Of String))(lJson)
        Assert.True(lBack.isSuccess)
        Assert.Equal(EMNextStep.nextRetry, lBack.mStatus)
        Assert.Equal("v", lBack.mValue)
        Assert.Equal("i", lBack.mInfo)
        Assert.Equal(3, lBack.mMax)
        Assert.False(lBack.mMsgShowed)
        ' OneParameter, TwoParameter and ThreeParameter also round-trip through Json.NET with
        ' their values.
        Assert.Equal(5, JsonConvert.DeserializeObject(Of OneParameter(Of Integer))(JsonConvert.SerializeObject(New OneParameter(Of Integer)(5))).mValue)
        Dim lTwo As TwoParameter(Of Integer, String) = JsonConvert.DeserializeObject(Of TwoParameter(Of Integer, String))(JsonConvert.SerializeObject(New TwoParameter(Of Integer, String)(1, "a")))
        Assert.Equal("a", lTwo.mValue2)
        Dim lThree As ThreeParameter(Of Integer, String, Boolean) = JsonConvert.DeserializeObject(Of ThreeParameter(Of Integer, String, Boolean))(JsonConvert.SerializeObject(New ThreeParameter(Of Integer, String, Boolean)(1, "a", True)))
        Assert.True(lThree.mValue3)
        Assert.Equal(1, lThree.mValue1)
    End Sub
End Class
