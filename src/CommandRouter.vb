''' <summary>
''' The program's link to the board's hardware commands (EnumCommandString, passed in a
''' COPYDATASTRUCT). No such device is attached here, so Load finds none and the processing model
''' stays None.
''' </summary>
Public NotInheritable Class CommandRouter
  Private Shared _processingModel As CommandId = CommandId.None

  Public Shared ReadOnly Property ProcessingModel As CommandId
    Get
      Return _processingModel
    End Get
  End Property

  ''' <summary>
  ''' Looks for the board device; with none found the model is None, so the licence check runs.
  ''' </summary>
  Public Shared Sub Load()
    _processingModel = CommandId.None
  End Sub

  ''' <summary>
  ''' The tray item WriteStickyNotes: brings the board back with its tool panel and a blank page to
  ''' write on.
  ''' </summary>
  Public Shared Sub WriteStickyNotes()
    BoardController.GetInstance().SetDisplayMode(BoardArgs.Tool)
    AppState.MainPanelView.AddBlankPaper()
  End Sub
End Class

''' <summary>
''' How the board's commands are processed. Permitted skips the licence check: it is not the
''' default value, and no start, setting or default yields it.
''' </summary>
Public Enum CommandId
  None = 0
  Permitted = 1
End Enum
