' A disposable contract whose init and start both return a SuccessFailResult, plus a read-only
' mHalt flag.
Imports Mana.ShareModule.ILifecycle

Namespace ILifecycle
  Public Interface ISoldier2
    Inherits IDisposable

    Function init() As SuccessFailResult

    Function start() As SuccessFailResult

    ReadOnly Property mHalt As Boolean
  End Interface
End Namespace
