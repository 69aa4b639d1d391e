' Result objects that carry an outcome enum, a status, an optional value and accumulated text,
' plus progress counters, for callers to return from steps and dialogs. InfoResultBase adds
' chainable editing of mInfo and mSubListInfo, and a clamped progress counter that raises eArrive
' at its maximum. NextStepResult and OKCancelResult fix the outcome and status enums and add
' factory methods. Each concrete class keeps private shared instances for common outcomes, handed
' out by read-only properties that rebuild an instance when its info, outcome or status has
' drifted from the default. Conversion methods copy selected fields into SuccessFailResult,
' YesNoResult or the non-generic class and leave the rest behind.
Imports Mana.Contracts.Share
Imports Newtonsoft.Json

''' <summary>
''' Under MemberSerialization.OptIn only members marked JsonProperty are serialized, so of the
''' members declared here only mMax, mMin and mStep reach JSON; the eArrive event and its handlers
''' are left out.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public MustInherit Class InfoResultBase(Of TResult, TStatus, TValue)
    Inherits FunctionResultBase(Of TResult, TStatus, TValue)

    ''' <summary>
    ''' Upper bound for mStep, which addStep clamps to. It defaults to 0, so on an instance built
    ''' without a range constructor any positive step clamps to 0 and eArrive fires at once.
    ''' </summary>
    <JsonProperty>
    Public mMax As Integer

    ''' <summary>
    ''' Lower bound of the range; only the range constructors read it, to seed mStep. addStep does
    ''' not clamp to it, so a negative pProgress can take mStep below mMin.
    ''' </summary>
    <JsonProperty>
    Public mMin As Integer

    ''' <summary>
    ''' Current progress, held at or below mMax by addStep.
    ''' </summary>
    <JsonProperty>
    Public mStep As Integer

    Public Event eArrive As EventHandler '当超过max时触发


    ''' <summary>
    ''' 增加进度
    ''' </summary>
    ''' <param name="pProgress">进度量</param>
    ''' <remarks></remarks>
    Public Sub addStep(ByVal pProgress As Integer)
        ' Example: mMin 0, mMax 10, mStep 8; addStep(5) gives 13, which is clamped to 10, and
        ' eArrive is then raised.
        mStep += pProgress
        If mStep > mMax Then
            mStep = mMax
        End If

        '到达最大值，完成！
        If mStep = mMax AndAlso eArriveEvent IsNot Nothing Then
            RaiseEvent eArrive(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' The constructors only pass their arguments to FunctionResultBase; the progress fields stay
    ''' at 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal pResult As TResult)
        MyBase.New(pResult)
    End Sub

    Public Sub New(ByVal pResult As TResult, ByVal pValue As TValue)
        MyBase.New(pResult, pValue)
    End Sub

    Public Sub New(ByVal pResult As TResult, ByVal pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    ''' <summary>
    ''' Appends pInfo with no separator and returns Me for chaining. The return is typed as the base
    ''' class, so a chain stays typed as InfoResultBase. When mInfo is empty or Nothing, pInfo
    ''' replaces it, so a Nothing pInfo leaves mInfo Nothing.
    ''' </summary>
    Public Overridable Function appendInfo(ByVal pInfo As String) As InfoResultBase(Of TResult, TStatus, TValue)
        If String.IsNullOrEmpty(mInfo) Then
            mInfo = pInfo
        Else
            mInfo &= pInfo
        End If

        Return Me
    End Function

    ''' <summary>
    ''' vbCrLf goes only between existing text and pInfo, never at the front: "a" then "b" gives "a"
    ''' &amp; vbCrLf &amp; "b", while a first call on empty mInfo gives just "b".
    ''' </summary>
    Public Overridable Function appendInfoLine(ByVal pInfo As String) As InfoResultBase(Of TResult, TStatus, TValue)
        If String.IsNullOrEmpty(mInfo) Then
            mInfo = pInfo
        Else
            mInfo &= vbCrLf & pInfo
        End If

        Return Me
    End Function



    ''' <summary>
    ''' Puts pInfo before the existing text, again with no separator: with mInfo "world",
    ''' insertInfo("hello ") gives "hello world".
    ''' </summary>
    Public Overridable Function insertInfo(ByVal pInfo As String) As InfoResultBase(Of TResult, TStatus, TValue)
        If String.IsNullOrEmpty(mInfo) Then
            mInfo = pInfo
        Else
            mInfo = pInfo & mInfo
        End If

        Return Me
    End Function

    ''' <summary>
    ''' Prepends pInfo and a vbCrLf, so the newest line comes first; on empty mInfo no line break is
    ''' added.
    ''' </summary>
    Public Overridable Function insertInfoLine(ByVal pInfo As String) As InfoResultBase(Of TResult, TStatus, TValue)
        If String.IsNullOrEmpty(mInfo) Then
            mInfo = pInfo
        Else
            mInfo = pInfo & vbCrLf & mInfo
        End If

        Return Me
    End Function

    ''' <summary>
    ''' Returns the same instance typed as the base. NextStepResult and OKCancelResult declare
    ''' Overloads getSelf with their own return type, and the one that runs depends on the static
    ''' type of the reference it is called through.
    ''' </summary>
    Public Function getSelf() As InfoResultBase(Of TResult, TStatus, TValue)
        Return Me
    End Function

    ''' <summary>
    ''' Joins lines in mSubListInfo without doubling breaks: when the text already ends with vbCrLf,
    ''' pInfo is appended directly. pInfo itself is not checked, so an empty pInfo after text
    ''' without a trailing vbCrLf still adds a line break.
    ''' </summary>
    Public Overridable Sub appendSubListInfoLine(ByVal pInfo As String)
        If String.IsNullOrEmpty(mSubListInfo) Then
            mSubListInfo = pInfo
        ElseIf mSubListInfo.EndsWith(vbCrLf) Then
            mSubListInfo = mSubListInfo & pInfo
        Else
            mSubListInfo = mSubListInfo & vbCrLf & pInfo
        End If
    End Sub

    ''' <summary>
    ''' An empty or Nothing pInfo is ignored. Otherwise pInfo goes first, followed by exactly one
    ''' vbCrLf. On empty mSubListInfo the result keeps that trailing break, e.g. "x" gives "x" &amp;
    ''' vbCrLf, which a later appendSubListInfoLine then joins without an extra break.
    ''' </summary>
    Public Overridable Sub insertSubListInfoLine(ByVal pInfo As String)
        If Not String.IsNullOrEmpty(pInfo) Then
            If pInfo.EndsWith(vbCrLf) Then
                mSubListInfo = pInfo & mSubListInfo
            Else
                mSubListInfo = pInfo & vbCrLf & mSubListInfo
            End If
        End If
    End Sub
End Class

''' <summary>
''' Non-generic form with an Integer value, adding shared retry and end-without-action results and
''' factories that store an exception. Its shared members carry the same names as those of
''' NextStepResult(Of TValue) and hide them, returning this type instead.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
<Obsolete("use SuccessFailResult")>
Public Class NextStepResult
    Inherits NextStepResult(Of Integer)

    ''' <summary>
    ''' Each instance is private and reached only through the matching shared property, which
    ''' replaces it once it has drifted from the outcome and status it was built with.
    ''' </summary>
    Private Shared _ContinueResult As New NextStepResult(EMEndContinue.mContinue, EMSuccessFail.mSuccess)
    Private Shared _EndResult As New NextStepResult(EMEndContinue.mEnd, EMSuccessFail.mSuccess)
    Private Shared _RetryResult As New NextStepResult(EMEndContinue.mRetry, EMSuccessFail.mSuccess)
    Private Shared _EndDoNothingResult As New NextStepResult(EMEndContinue.mEnd, EMSuccessFail.mDoNothing)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructors chain upward, each setting one more field after a shorter overload, so mResult
    ''' is always set before mStatus or mInfo.
    ''' </summary>
    Public Sub New(ByVal pResult As EMEndContinue)
        Me.New()
        mResult = pResult
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pStatus As EMSuccessFail)
        Me.New(pResult)
        mStatus = pStatus
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pInfo As String)
        Me.New(pResult)
        mInfo = pInfo
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pStatus As EMSuccessFail, ByVal pInfo As String)
        Me.New(pResult, pInfo)
        mStatus = pStatus
    End Sub

    ''' <summary>
    ''' Sets the progress range and starts mStep at pMin: (mContinue, "copy", 100, 0) gives mStep 0,
    ''' and addStep calls then count toward 100.
    ''' </summary>
    Public Sub New(ByVal pResult As EMEndContinue, ByVal pInfo As String, ByVal pMax As Integer, ByVal pMin As Integer)
        Me.New(pResult, pInfo)
        mMax = pMax
        mMin = pMin
        mStep = pMin
    End Sub

    ''' <summary>
    ''' Gives Me back typed as NextStepResult to a caller holding this type; after appendInfo, whose
    ''' return is typed as the base, the base getSelf is picked instead.
    ''' </summary>
    Public Overloads Function getSelf() As NextStepResult
        Return Me
    End Function

    Public Shared ReadOnly Property mContinueResult As NextStepResult 'because modify member, can not be a static
        Get
            Return mContinue
        End Get
    End Property

    ''' <summary>
    ''' The cached instance is shared by every caller. A caller that sets its info, mResult or
    ''' mStatus changes what the others see until the next read of this property swaps in a
    ''' fresh one.
    ''' </summary>
    Public Shared ReadOnly Property mContinue As NextStepResult
        Get
            If Not String.IsNullOrEmpty(_ContinueResult.mInfo) OrElse _ContinueResult.mResult <> EMEndContinue.mContinue OrElse _ContinueResult.mStatus <> EMSuccessFail.mSuccess Then
                _ContinueResult = New NextStepResult(EMEndContinue.mContinue, EMSuccessFail.mSuccess)
            End If

            Return _ContinueResult
        End Get
    End Property

    Public Shared ReadOnly Property mEndResult As NextStepResult 'because modify member, can not be a static
        Get
            Return mEnd
        End Get
    End Property

    ''' <summary>
    ''' The cache is rebuilt when the shared instance has gained info or its mResult or mStatus
    ''' has been changed. Other fields, such as mException, are not checked. References
    ''' already handed out keep pointing at the old instance.
    ''' </summary>
    Public Shared ReadOnly Property mEnd As NextStepResult
        Get
            If Not String.IsNullOrEmpty(_EndResult.mInfo) OrElse _EndResult.mResult <> EMEndContinue.mEnd OrElse _EndResult.mStatus <> EMSuccessFail.mSuccess Then
                _EndResult = New NextStepResult(EMEndContinue.mEnd, EMSuccessFail.mSuccess)
            End If

            Return _EndResult
        End Get
    End Property

    ''' <summary>
    ''' A non-empty mInfo or a changed mResult or mStatus causes a fresh instance.
    ''' </summary>
    Public Shared ReadOnly Property mRetryResult As NextStepResult 'because modify member, can not be a static
        Get
            If Not String.IsNullOrEmpty(_RetryResult.mInfo) OrElse _RetryResult.mResult <> EMEndContinue.mRetry OrElse _RetryResult.mStatus <> EMSuccessFail.mSuccess Then
                _RetryResult = New NextStepResult(EMEndContinue.mRetry, EMSuccessFail.mSuccess)
            End If

            Return _RetryResult
        End Get
    End Property

    ''' <summary>
    ''' A non-empty mInfo or a changed mResult or mStatus causes a fresh instance.
    ''' </summary>
    Public Shared ReadOnly Property mEndDoNothingResult As NextStepResult 'because modify member, can not be a static
        Get
            If Not String.IsNullOrEmpty(_EndDoNothingResult.mInfo) OrElse _EndDoNothingResult.mResult <> EMEndContinue.mEnd OrElse _EndDoNothingResult.mStatus <> EMSuccessFail.mDoNothing Then
                _EndDoNothingResult = New NextStepResult(EMEndContinue.mEnd, EMSuccessFail.mDoNothing)
            End If

            Return _EndDoNothingResult
        End Get
    End Property

    ''' <summary>
    ''' Factories always build a new instance, unlike the shared properties, so the result can be
    ''' edited without touching what other callers receive.
    ''' </summary>
    Public Shared Function createEndResult(ByVal pStatus As EMSuccessFail) As NextStepResult
        Return New NextStepResult(EMEndContinue.mEnd, pStatus)
    End Function

    Public Shared Function createEndResult(ByVal pStatus As EMSuccessFail, ByVal pInfo As String) As NextStepResult
        Return New NextStepResult(EMEndContinue.mEnd, pStatus, pInfo)
    End Function

    ''' <summary>
    ''' pException must not be Nothing, since its Message is read to fill mInfo; the exception
    ''' itself is kept in mException.
    ''' </summary>
    Public Shared Function createEndResult(ByVal pStatus As EMSuccessFail, ByVal pException As Exception) As NextStepResult
        Return New NextStepResult(EMEndContinue.mEnd, pStatus, pException.Message) With {
            .mException = pException
        }
    End Function

    Public Shared Function createContinueResult(ByVal pInfo As String) As NextStepResult
        Return New NextStepResult(EMEndContinue.mContinue, pInfo)
    End Function

    ''' <summary>
    ''' Sets the same fields as the three-argument constructor, through an object initializer after
    ''' mResult.
    ''' </summary>
    Public Shared Function createContinueResult(ByVal pStatus As EMSuccessFail, ByVal pInfo As String) As NextStepResult
        Return New NextStepResult(EMEndContinue.mContinue) With {
            .mStatus = pStatus,
            .mInfo = pInfo
        }
    End Function

    Public Shared Function createRetryResult(ByVal pInfo As String) As NextStepResult
        Return New NextStepResult(EMEndContinue.mRetry, pInfo)
    End Function

    Public Shared Function createRetryResult(ByVal pStatus As EMSuccessFail, ByVal pInfo As String) As NextStepResult
        Return New NextStepResult(EMEndContinue.mRetry) With {
            .mStatus = pStatus,
            .mInfo = pInfo
        }
    End Function

    ''' <summary>
    ''' Only mStatus and mInfo are passed on; mResult, mException and the progress fields are
    ''' dropped.
    ''' </summary>
    Public Function toSuccessFailResult() As SuccessFailResult
        Return New SuccessFailResult(mStatus, mInfo)
    End Function

    ''' <summary>
    ''' The value comes from pValue, not from this instance's Integer mValue.
    ''' </summary>
    Public Function toSuccessFailResult(Of TValue)(ByVal pValue As TValue) As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(mStatus, mInfo, pValue)
    End Function
End Class


''' <summary>
''' Generic form whose outcome is EMEndContinue and status EMSuccessFail, carrying mValue of type
''' TValue. Shared fields in a generic class exist once per type argument, so NextStepResult(Of
''' String) and NextStepResult(Of Integer) each keep their own pair of shared instances.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
<Obsolete("use SuccessFailResult")>
Public Class NextStepResult(Of TValue)
    Inherits InfoResultBase(Of EMEndContinue, EMSuccessFail, TValue)

    Private Shared _ContinueResult As New NextStepResult(Of TValue)(EMEndContinue.mContinue, EMSuccessFail.mSuccess)
    Private Shared _EndResult As New NextStepResult(Of TValue)(EMEndContinue.mEnd, EMSuccessFail.mSuccess)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue)
        Me.New()
        mResult = pResult
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pStatus As EMSuccessFail)
        Me.New(pResult)
        mStatus = pStatus
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pValue As TValue)
        Me.New(pResult)
        mValue = pValue
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pStatus As EMSuccessFail, ByVal pInfo As String)
        Me.New(pResult)
        mStatus = pStatus
        mInfo = pInfo
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pStatus As EMSuccessFail, ByVal pValue As TValue)
        Me.New(pResult, pValue)
        mStatus = pStatus
    End Sub

    Public Sub New(ByVal pResult As EMEndContinue, ByVal pStatus As EMSuccessFail, ByVal pValue As TValue, ByVal pInfo As String)
        Me.New(pResult, pValue)
        mStatus = pStatus
        mInfo = pInfo
    End Sub

    ''' <summary>
    ''' pValue is stored in mInfo, not mValue; mStep starts at pMin, as in the non-generic range
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal pResult As EMEndContinue, ByVal pValue As String, ByVal pMax As Integer, ByVal pMin As Integer)
        Me.New(pResult)
        mInfo = pValue
        mMax = pMax
        mMin = pMin
        mStep = pMin
    End Sub

    Public Shared ReadOnly Property mContinueResult As NextStepResult(Of TValue) 'because modify member, can not be a static
        Get
            Return mContinue
        End Get
    End Property

    Public Shared ReadOnly Property mContinue As NextStepResult(Of TValue)
        Get
            ' Rebuilt when info was added or mResult or mStatus was changed on the shared
            ' instance; mValue is not checked.
            If Not String.IsNullOrEmpty(_ContinueResult.mInfo) OrElse _ContinueResult.mResult <> EMEndContinue.mContinue OrElse _ContinueResult.mStatus <> EMSuccessFail.mSuccess Then
                _ContinueResult = New NextStepResult(Of TValue)(EMEndContinue.mContinue, EMSuccessFail.mSuccess)
            End If

            Return _ContinueResult
        End Get
    End Property

    Public Shared ReadOnly Property mEndResult As NextStepResult(Of TValue) 'because modify member, can not be a static
        Get
            ' A non-empty mInfo or a changed mResult or mStatus causes a fresh instance; a
            ' changed mValue survives on the shared one.
            If Not String.IsNullOrEmpty(_EndResult.mInfo) OrElse _EndResult.mResult <> EMEndContinue.mEnd OrElse _EndResult.mStatus <> EMSuccessFail.mSuccess Then
                _EndResult = New NextStepResult(Of TValue)(EMEndContinue.mEnd, EMSuccessFail.mSuccess)
            End If

            Return _EndResult
        End Get
    End Property

    Public Shared Function createEndResult(ByVal pStatus As EMSuccessFail) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mEnd, pStatus)
    End Function

    ''' <summary>
    ''' Success is set here; the overload with pStatus returns a value under another status.
    ''' </summary>
    Public Shared Function createEndResult(ByVal pValue As TValue) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mEnd) With {
            .mStatus = EMSuccessFail.mSuccess,
            .mValue = pValue
        }
    End Function

    Public Shared Function createEndResult(ByVal pStatus As EMSuccessFail, ByVal pValue As TValue) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mEnd, pStatus, pValue)
    End Function

    Public Shared Function createEndResult(ByVal pStatus As EMSuccessFail, ByVal pInfo As String) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mEnd, pStatus, pInfo)
    End Function

    ''' <summary>
    ''' Sets mStatus to mSuccess explicitly, whereas the non-generic createContinueResult(pInfo)
    ''' leaves mStatus as the constructor chain left it.
    ''' </summary>
    Public Shared Function createContinueResult(ByVal pInfo As String) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mContinue) With {
            .mStatus = EMSuccessFail.mSuccess,
            .mInfo = pInfo
        }
    End Function

    Public Shared Function createContinueResult(ByVal pValue As TValue) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mContinue) With {
            .mStatus = EMSuccessFail.mSuccess,
            .mValue = pValue
        }
    End Function

    Public Shared Function createContinueResult(ByVal pStatus As EMSuccessFail, ByVal pValue As TValue) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mContinue, pStatus, pValue)
    End Function

    Public Shared Function createContinueResult(ByVal pStatus As EMSuccessFail, ByVal pInfo As String) As NextStepResult(Of TValue)
        Return New NextStepResult(Of TValue)(EMEndContinue.mContinue, pStatus, pInfo)
    End Function

    ''' <summary>
    ''' Copies mResult, mStatus and mInfo; mValue, mException and the progress fields are lost.
    ''' </summary>
    Public Function toProcessResult() As NextStepResult
        Return New NextStepResult(mResult, mStatus, mInfo)
    End Function

    ''' <summary>
    ''' Keeps mValue but drops mResult, so a continue result and an end result convert alike.
    ''' </summary>
    Public Function toSuccessFailResult() As SuccessFailResult(Of TValue)
        Return New SuccessFailResult(Of TValue)(mStatus, mInfo, mValue)
    End Function
End Class

''' <summary>
''' Dialog-style outcome of OK, Cancel or Later with an Integer value, whose status type is
''' EMNextStep. Its shared instances are rebuilt on a changed mInfo or mResult only.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class OKCancelResult
    Inherits OKCancelResult(Of Integer)

    Private Shared _OKResult As New OKCancelResult(EMOKCancel.mOK)
    Private Shared _CancelResult As New OKCancelResult(EMOKCancel.mCancel)
    Private Shared _LaterResult As New OKCancelResult(EMOKCancel.mLater)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal pResult As EMOKCancel)
        MyBase.New(pResult)
    End Sub

    Public Sub New(ByVal pResult As EMOKCancel, ByVal pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    Public Overloads Function getSelf() As OKCancelResult
        Return Me
    End Function

    Public Shared ReadOnly Property mOKResult() As OKCancelResult 'because modify member, can not be a static
        Get
            Return mOK
        End Get
    End Property

    Public Shared ReadOnly Property mOK() As OKCancelResult
        Get
            ' mStatus is not part of the check, so a status set on the shared instance survives
            ' the next read.
            If Not String.IsNullOrEmpty(_OKResult.mInfo) OrElse _OKResult.mResult <> EMOKCancel.mOK Then
                _OKResult = New OKCancelResult(EMOKCancel.mOK)
            End If

            Return _OKResult
        End Get
    End Property

    Public Shared ReadOnly Property mCancelResult() As OKCancelResult 'because modify member, can not be a static
        Get
            Return mCancel
        End Get
    End Property

    Public Shared ReadOnly Property mCancel() As OKCancelResult
        Get
            If Not String.IsNullOrEmpty(_CancelResult.mInfo) OrElse _CancelResult.mResult <> EMOKCancel.mCancel Then
                _CancelResult = New OKCancelResult(EMOKCancel.mCancel)
            End If

            Return _CancelResult
        End Get
    End Property

    Public Shared ReadOnly Property mLaterResult() As OKCancelResult 'because modify member, can not be a static
        Get
            Return mLater
        End Get
    End Property

    Public Shared ReadOnly Property mLater() As OKCancelResult
        Get
            If Not String.IsNullOrEmpty(_LaterResult.mInfo) OrElse _LaterResult.mResult <> EMOKCancel.mLater Then
                _LaterResult = New OKCancelResult(EMOKCancel.mLater)
            End If

            Return _LaterResult
        End Get
    End Property

    Public Shared Function createOK(ByVal pInfo As String) As OKCancelResult
        Return New OKCancelResult(EMOKCancel.mOK, pInfo)
    End Function

    Public Shared Function createCancel(ByVal pInfo As String) As OKCancelResult
        Return New OKCancelResult(EMOKCancel.mCancel, pInfo)
    End Function

    ''' <summary>
    ''' A Nothing pException yields the shared cancel instance, not a new one, so editing the
    ''' returned object then changes what later readers of mCancel see until its info or outcome
    ''' forces a rebuild.
    ''' </summary>
    Public Shared Function createCancel(ByVal pException As Exception) As OKCancelResult
        If pException IsNot Nothing Then
            Return New OKCancelResult(EMOKCancel.mCancel, pException.Message) With {
                .mException = pException
            }
        Else
            Return mCancelResult
        End If
    End Function

    ''' <summary>
    ''' Joins pInfo and the exception message with a colon: "Load" and "timeout" give
    ''' "Load:timeout". With no exception only pInfo is used, in a new instance.
    ''' </summary>
    Public Shared Function createExceptionCancel(ByVal pInfo As String, ByVal pException As Exception) As OKCancelResult
        If pException IsNot Nothing Then
            Return New OKCancelResult(EMOKCancel.mCancel, pInfo & ":" & pException.Message) With {
                .mException = pException
            }
        Else
            Return createCancel(pInfo)
        End If
    End Function

    Public Shared Function createLater(ByVal pInfo As String) As OKCancelResult
        Return New OKCancelResult(EMOKCancel.mLater, pInfo)
    End Function

    ''' <summary>
    ''' OK maps to mYes, Cancel to mNo, and any other value, such as mLater, to mError. mInfo and
    ''' mErrCode are copied; mStatus, mException and the value are not.
    ''' </summary>
    Public Function toYesNoResult() As YesNoResult
        Dim lResult As New YesNoResult()

        Select Case mResult '这里可以直接强制转，但是如果枚举改变，那么就会出错，所以用case保障。
            Case EMOKCancel.mOK
                lResult.mResult = EMYesNo.mYes
            Case EMOKCancel.mCancel
                lResult.mResult = EMYesNo.mNo
            Case Else
                lResult.mResult = EMYesNo.mError
        End Select

        lResult.mInfo = mInfo
        lResult.mErrCode = mErrCode

        Return lResult.getSelf
    End Function

    ''' <summary>
    ''' OK maps to mSuccess and Cancel to mFailed; Later and any other value become mDoNothing.
    ''' Unlike toYesNoResult, this also copies mStatus.
    ''' </summary>
    Public Function toSuccessFailResult() As SuccessFailResult
        Dim lResult As New SuccessFailResult()

        Select Case mResult '这里可以直接强制转，但是如果枚举改变，那么就会出错，所以用case保障。
            Case EMOKCancel.mOK
                lResult.mResult = EMSuccessFail.mSuccess
            Case EMOKCancel.mCancel
                lResult.mResult = EMSuccessFail.mFailed
            Case Else
                lResult.mResult = EMSuccessFail.mDoNothing
        End Select

        lResult.mInfo = mInfo
        lResult.mStatus = mStatus
        lResult.mErrCode = mErrCode

        Return lResult.getSelf
    End Function
End Class


''' <summary>
''' Generic dialog outcome with status type EMNextStep; as with the generic NextStepResult, each
''' type argument has its own three shared instances. Only createOK takes a value; the other
''' factories take text or an exception.
''' </summary>
<Serializable>
<JsonObject(MemberSerialization.OptIn)>
Public Class OKCancelResult(Of TValue)
    Inherits InfoResultBase(Of EMOKCancel, EMNextStep, TValue)

    Private Shared _OKResult As New OKCancelResult(Of TValue)(EMOKCancel.mOK)
    Private Shared _CancelResult As New OKCancelResult(Of TValue)(EMOKCancel.mCancel)
    Private Shared _LaterResult As New OKCancelResult(Of TValue)(EMOKCancel.mLater)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal pResult As EMOKCancel)
        MyBase.New(pResult)
    End Sub

    Public Sub New(ByVal pResult As EMOKCancel, ByVal pValue As TValue)
        MyBase.New(pResult, pValue)
    End Sub

    Public Sub New(ByVal pResult As EMOKCancel, ByVal pInfo As String)
        MyBase.New(pResult, pInfo)
    End Sub

    Public Shared ReadOnly Property mOK() As OKCancelResult(Of TValue)
        Get
            If Not String.IsNullOrEmpty(_OKResult.mInfo) OrElse _OKResult.mResult <> EMOKCancel.mOK Then
                _OKResult = New OKCancelResult(Of TValue)(EMOKCancel.mOK)
            End If

            Return _OKResult
        End Get
    End Property

    Public Shared ReadOnly Property mCancel() As OKCancelResult(Of TValue)
        Get
            If Not String.IsNullOrEmpty(_CancelResult.mInfo) OrElse _CancelResult.mResult <> EMOKCancel.mCancel Then
                _CancelResult = New OKCancelResult(Of TValue)(EMOKCancel.mCancel)
            End If

            Return _CancelResult
        End Get
    End Property

    Public Shared ReadOnly Property mLater() As OKCancelResult(Of TValue)
        Get
            If Not String.IsNullOrEmpty(_LaterResult.mInfo) OrElse _LaterResult.mResult <> EMOKCancel.mLater Then
                _LaterResult = New OKCancelResult(Of TValue)(EMOKCancel.mLater)
            End If

            Return _LaterResult
        End Get
    End Property

    Public Shared Function createCancel(ByVal pInfo As String) As OKCancelResult(Of TValue)
        Return New OKCancelResult(Of TValue)(EMOKCancel.mCancel, pInfo)
    End Function

    Public Shared Function createCancel(ByVal pException As Exception) As OKCancelResult(Of TValue)
        If pException IsNot Nothing Then
            Return New OKCancelResult(Of TValue)(EMOKCancel.mCancel, pException.Message) With {
                .mException = pException
            }
        Else
            ' Same as the non-generic createCancel: without an exception the shared instance is
            ' returned.
            Return mCancel
        End If
    End Function

    Public Shared Function createExceptionCancel(ByVal pInfo As String, ByVal pException As Exception) As OKCancelResult(Of TValue)
        If pException IsNot Nothing Then
            Return New OKCancelResult(Of TValue)(EMOKCancel.mCancel, pInfo & ":" & pException.Message) With {
                .mException = pException
            }
        Else
            Return createCancel(pInfo)
        End If
    End Function

    Public Shared Function createOK(ByVal pValue As TValue) As OKCancelResult(Of TValue)
        Return New OKCancelResult(Of TValue)(EMOKCancel.mOK, pValue)
    End Function

    Public Shared Function createLater(ByVal pInfo As String) As OKCancelResult(Of TValue)
        Return New OKCancelResult(Of TValue)(EMOKCancel.mLater, pInfo)
    End Function

    ''' <summary>
    ''' Keeps only the outcome and mInfo; mValue, mException, mStatus and mErrCode are left behind.
    ''' </summary>
    Public Function toOKCancelResult() As OKCancelResult
        Return New OKCancelResult(mResult, mInfo)
    End Function
End Class
