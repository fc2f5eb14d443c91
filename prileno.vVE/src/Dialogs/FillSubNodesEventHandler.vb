' Declares the delegate type for handlers that take a FillSubNodesEventArgs.
Namespace Dialogs
  Public Delegate Sub FillSubNodesEventHandler(ByVal sender As Object, ByVal e As FillSubNodesEventArgs)
End Namespace
