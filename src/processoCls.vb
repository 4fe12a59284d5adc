''' <summary>
''' An empty class that declares no fields, methods or events.
''' </summary>
Public Class processoCls

End Class
