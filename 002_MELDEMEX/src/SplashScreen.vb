''' <summary>
''' Declares SplashScreen with an empty body and no members of its own.
''' </summary>
Public Class SplashScreen

End Class
