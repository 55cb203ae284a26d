Public Class Form139

End Class
