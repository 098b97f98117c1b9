''' <summary>A method without arguments, posted to the control's thread.</summary>
Public Delegate Sub VoidHandler()
