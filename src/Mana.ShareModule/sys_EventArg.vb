''' <summary>
''' 事件参数增加一个泛型参数，替代EventArg避免拆箱
''' </summary>
Public Class TEventArg(Of T)
    Inherits EventArgs

    ''' <summary>
    ''' The payload carried to handlers.
    ''' </summary>
    Public mArg As T

    ''' <summary>
    ''' 是否处理过,或者处理，默认不处理
    ''' </summary>
    Public mProcessed As Boolean

    ''' <summary>
    ''' Each read creates a new instance, so setting mProcessed on one returned object does not
    ''' affect another.
    ''' </summary>
    Public Shared ReadOnly Property empty As TEventArg(Of T)
        Get
            Return New TEventArg(Of T)
        End Get
    End Property

    ''' <summary>
    ''' mArg keeps T's default value and mProcessed is False.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' mProcessed starts False.
    ''' </summary>
    Public Sub New(ByVal p As T)
        MyBase.New()
        mArg = p
    End Sub
End Class

''' <summary>
''' 事件参数增加一个泛型参数，替代EventArg避免拆箱
''' </summary>
Public Class TEventArg(Of T1, T2)
    Inherits EventArgs

    ''' <summary>
    ''' Both payload values start at their types' defaults when the parameterless constructor is
    ''' used.
    ''' </summary>
    Public mArg1 As T1
    Public mArg2 As T2

    ''' <summary>
    ''' 是否处理过,或者处理，默认不处理
    ''' </summary>
    Public mProcessed As Boolean

    ''' <summary>
    ''' Returns a new instance on every read, just as the one-argument form does.
    ''' </summary>
    Public Shared ReadOnly Property empty As TEventArg(Of T1, T2)
        Get
            Return New TEventArg(Of T1, T2)
        End Get
    End Property


    Public Sub New()
    End Sub

    Public Sub New(ByVal p1 As T1, ByVal p2 As T2)
        mArg1 = p1
        mArg2 = p2
    End Sub
End Class

''' <summary>
''' 事件参数增加一个泛型参数，替代EventArg避免拆箱
''' </summary>
Public Class OneTEventArgs(Of T)
    Inherits EventArgs

    ''' <summary>
    ''' The single payload, set only by the constructor.
    ''' </summary>
    Public m As T

    ''' <summary>
    ''' 是否处理过,或者处理，默认不处理
    ''' </summary>
    Public mProcessed As Boolean

    ''' <summary>
    ''' This is the only constructor, so a value, possibly Nothing, must always be supplied.
    ''' </summary>
    Public Sub New(ByVal p As T)
        m = p
    End Sub
End Class
