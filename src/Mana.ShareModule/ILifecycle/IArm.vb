' Describes a disposable part that is set up through init, which returns a HandleResult.
Imports Mana.ShareModule.ILifecycle
Namespace ILifecycle
  Public Interface IArm
    Inherits IDisposable

    Function init() As HandleResult
  End Interface
End Namespace
