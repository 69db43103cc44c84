''' <summary>
''' 用于 Control.Invoke 的无参委托。
''' </summary>
Public Delegate Sub MyInvoke()
