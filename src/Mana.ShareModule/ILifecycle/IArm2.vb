' A disposable part set up through init, which reports a SuccessFailResult rather than a
' HandleResult.
Imports Mana.ShareModule.ILifecycle

Namespace ILifecycle
  Public Interface IArm2
    Inherits IDisposable
    Function init() As SuccessFailResult
  End Interface
End Namespace
