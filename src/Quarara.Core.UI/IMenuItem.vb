''' <summary>
''' Menu entry abstraction with text, image and a Click event.
''' </summary>
Public Interface IMenuItem
    Event Click As EventHandler

    Property Text As String
    Property Image As Image

End Interface
