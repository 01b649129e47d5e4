Namespace CardGameFramework
''' <summary>
''' Spaced by 20 so that the sort key Suit + PlayValue keeps each plain suit (play values 1 to 14)
''' together, and every trump (100 to 2100) above them all.
''' </summary>
Public Enum Suit
    Clubs = 0
    Spades = 20
    Hearts = 40
    Diamonds = 60
    Trumps = 80
    Fool = 100
End Enum
End Namespace
