' Defines a class with no members, so it holds no state or behavior.
Imports zenviTor

Public Class PASnsCommonAccess
End Class
