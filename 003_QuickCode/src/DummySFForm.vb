''' <summary>
''' Declares an empty public class that adds no fields or methods here.
''' </summary>
Public Class DummySFForm

End Class
