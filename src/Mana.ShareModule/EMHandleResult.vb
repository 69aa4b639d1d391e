''' <summary>
''' Handle Result
''' handleEnd: End Handle
''' handleContinue : Continue Handle
''' handleFail: Fail Handle
''' handleOK: Handle OK
''' handleCancel: Command canceled
''' </summary>
Public Enum EMHandleResult
  ''' <summary>
  ''' Values are distinct powers of two, so each sets a separate bit.
  ''' </summary>
  handleEnd = 1

  handleContinue = 2

  handleFail = 4

  handleOK = 8

  handleCancel = 16
End Enum
