''' <summary>
''' Declares an empty form class that has no members or behavior.
''' </summary>
Public Class Form1

End Class
