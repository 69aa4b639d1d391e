''' <summary>
''' Provides small holder types. TwoValue pairs two values of one type. TwoQueueValue shifts new
''' values in like a two-slot queue. ValueObject pairs display text with a value and orders entries
''' by the value. OneParameter wraps one value as the only field included in Newtonsoft.Json
''' serialization.
''' </summary>
Public Class TwoValue(Of T)
    Public mFirstValue As T
    Public mSecondValue As T
    Public Sub New(ByVal pFirstValue As T, ByVal pSecondValue As T)
        mFirstValue = pFirstValue
        mSecondValue = pSecondValue
    End Sub
End Class

''' <summary>
''' 模拟队列，包含一个先进的值和一个第二个最新的值
''' </summary>
Public Class TwoQueueValue(Of T)
    Inherits TwoValue(Of T)

    Public Sub New()
        ' Nothing becomes T's default, so both slots start as 0 for numbers or Nothing for
        ' reference types.
        MyBase.New(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal pFirstValue As T, ByVal pSecondValue As T)
        MyBase.New(pFirstValue, pSecondValue)
    End Sub

    ''' <summary>
    ''' The older value is discarded. For example, holding (1, 2) and pushing 3 leaves (2, 3).
    ''' </summary>
    Public Sub push(ByVal pValue As T)
        mFirstValue = mSecondValue
        mSecondValue = pValue
    End Sub
End Class

''' <summary>
''' 包含字符串数据和对象值
''' </summary>
Public Class ValueObject
    Inherits ValueObject(Of Object)

    ''' <summary>
    ''' Reads and writes the same storage as mText.
    ''' </summary>
    Public Overloads Property text() As String
        Get
            Return MyBase.mText
        End Get

        Set(ByVal value As String)
            MyBase.mText = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same storage as mValue.
    ''' </summary>
    Public Overloads Property theValue() As Object
        Get
            Return MyBase.mValue
        End Get

        Set(ByVal value As Object)
            MyBase.mValue = value
        End Set
    End Property

    Sub New(ByVal pText As String, ByVal pValue As Object)
        MyBase.New(pText, pValue)
    End Sub
End Class

''' <summary>
''' 包含字符串数据和对象值
''' </summary>
Public Class ValueObject(Of T)
    Implements IComparable(Of ValueObject(Of T))

    ''' <summary>
    ''' 为输出值名称用于显示
    ''' </summary>
    Public Const displayMemeber As String = "mText"

    ''' <summary>
    ''' 变量值
    ''' </summary>
    Public Const valueMember As String = "mValue"

    ''' <summary>
    ''' 值的文本描述
    ''' </summary>
    Protected _text As String
    ''' <summary>
    ''' 实际的Value值
    ''' </summary>
    Protected _value As T

    Public mUDData As String

    ''' <summary>
    ''' Overridable so subclasses can intercept access; the constructor assigns through this
    ''' property.
    ''' </summary>
    Public Overridable Property mText() As String
        Get
            Return _text
        End Get

        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Overridable Property mValue() As T
        Get
            Return _value
        End Get

        Set(ByVal value As T)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' 判断数值是否相等(只是数值),文本不考虑
    ''' </summary>
    Public Shadows Function Equals(ByVal pOther As ValueObject(Of T)) As Boolean
        ' Only the values are compared. Entries with texts "A" and "B" that both hold 5 are equal.
        ' Shadows leaves Object.Equals untouched.
        Return CompareTo(pOther) = 0
    End Function

    Public Sub New()
    End Sub

    Public Sub New(ByVal pText As String, ByVal pValue As T)
        mText = pText
        mValue = pValue
    End Sub

    ''' <summary>
    ''' Returning the text makes list controls that call ToString show the description, not the
    ''' value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mText
    End Function

    Public Function CompareTo(ByVal pOther As ValueObject(Of T)) As Integer Implements IComparable(Of ValueObject(Of T)).CompareTo
        If Not pOther Is Nothing Then
            ' Two null values are equal.
            If (mValue Is Nothing AndAlso pOther.mValue Is Nothing) Then
                Return 0
            ElseIf mValue Is Nothing Then
                ' A null value sorts after a set one, as a null pOther does.
                Return 1
            ElseIf pOther.mValue Is Nothing Then
                ' A set value sorts before a null one.
                Return -1
            ElseIf IsNumeric(mValue) AndAlso IsNumeric(pOther.mValue) Then
                ' Numeric-looking values compare as numbers, so "10" sorts after "9". A plain
                ' string comparison would put it first.
                Return Val(mValue).CompareTo(Val(pOther.mValue))
            Else
                ' Other values fall back to a culture-sensitive comparison of their ToString text.
                Return mValue.ToString().CompareTo(pOther.mValue.ToString())
            End If
        End If
        ' A null pOther gives -1, so this instance sorts before it.
        Return -1
    End Function

    ''' <summary>
    ''' 动态数组排序比较,数组sort排序
    ''' </summary>
    Public Shared Function compareByText(ByVal x As ValueObject(Of T), y As ValueObject(Of T)) As Integer
        ' Meant as a Comparison delegate for List.Sort or Array.Sort. String.Compare puts null
        ' texts first, but a null x or y throws.
        Return String.Compare(x.mText, y.mText)
    End Function
End Class

''' <summary>
''' 包装一个参数，例如返回值
''' </summary>
<Newtonsoft.Json.JsonObject(Newtonsoft.Json.MemberSerialization.OptIn)>
<Serializable>
Public Class OneParameter(Of T)
    ''' <summary>
    '''  返回值
    ''' </summary> 
    <Newtonsoft.Json.JsonProperty>
    Public mValue As T

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores pValue as given; the parameterless constructor leaves mValue at T's default.
    ''' </summary>
    Public Sub New(ByVal pValue As T)
        mValue = pValue
    End Sub
End Class
