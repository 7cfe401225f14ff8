''' <summary>
''' Declares the public PresetDialog class, whose body here defines no members or behaviour.
''' </summary>
Public Class PresetDialog

End Class
