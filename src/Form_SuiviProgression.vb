''' <summary>
''' Declares the form class, and this part adds no members or event handlers.
''' </summary>
Public Class Form_SuiviProgression

End Class
