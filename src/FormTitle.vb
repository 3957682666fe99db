''' <summary>
''' Declares FormTitle as a class with an empty body and no members.
''' </summary>
Public Class FormTitle

End Class
