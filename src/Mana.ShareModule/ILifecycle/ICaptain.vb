' Extends ISoldier with restart, suspend, comeback and halt, where the first three return a
' SuccessFailResult.
Imports Mana.ShareModule.ILifecycle

Namespace ILifecycle
  Public Interface ICaptain
    Inherits ISoldier

    Function restart() As SuccessFailResult

    Function suspend() As SuccessFailResult

    Function comeback() As SuccessFailResult

    Sub disposeForRestart()

    Sub halt()
  End Interface
End Namespace
