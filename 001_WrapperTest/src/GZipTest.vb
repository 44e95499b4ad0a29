''' <summary>
''' Declares an empty test class with no members or test methods.
''' </summary>
Public Class GZipTest

End Class
