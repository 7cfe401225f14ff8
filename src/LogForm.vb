''' <summary>
''' Declares the public LogForm class, whose body here defines no members or behaviour.
''' </summary>
Public Class LogForm

End Class
