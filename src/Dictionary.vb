''' <summary>
''' The class that the Dictionary resources (Dictionary.resx) belong to.
''' </summary>
Public Class Dictionary
End Class
