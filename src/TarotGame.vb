''' <summary>
''' The game that MainWindow holds as _game; the window keeps the game's state itself.
''' </summary>
Public Class TarotGame

End Class
