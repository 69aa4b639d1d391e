' A disposable contract whose init and run both return a HandleResult, plus a read-only mHalt
' flag.
Imports Mana.ShareModule.ILifecycle
Namespace ILifecycle
  Public Interface ISoldier
    Inherits IDisposable

    Function init() As HandleResult

    Function run() As HandleResult

    ReadOnly Property mHalt As Boolean
  End Interface
End Namespace
