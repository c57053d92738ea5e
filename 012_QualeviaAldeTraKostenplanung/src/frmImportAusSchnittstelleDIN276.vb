''' <summary>
''' Delegate signatures: one hands a Boolean result back by reference, the other takes no arguments
''' and returns nothing.
''' </summary>
Public Delegate Sub DBDFinishCallback(ByRef AResult As Boolean)

Public Delegate Sub EnableCallback()
