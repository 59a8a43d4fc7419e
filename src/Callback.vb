''' <summary>
''' Parameterless, valueless method signature for passing an action to run later.
''' </summary>
Public Delegate Sub Callback()
