''' <summary>
''' Takes no arguments and returns nothing; Friend keeps it inside this assembly.
''' </summary>
Friend Delegate Sub DrawItem()
