''' <summary>
''' Delegate type for any Sub that takes no arguments and returns nothing.
''' </summary>
Delegate Sub voidDelegate()
