''' <summary>
''' Declares the class with no members, adding no state or behavior here.
''' </summary>
Public Class UC_LocalToolBar



End Class
