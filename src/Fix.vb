''' <summary>
''' An empty class body; a left double-click on the chart shows Fix as a dialog.
''' </summary>
Public Class Fix

End Class
