''' <summary>
''' Declares a class with no members, so instances carry no state or behaviour.
''' </summary>
Public Class RadioInfo

End Class
