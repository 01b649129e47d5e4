Namespace CardGameFramework
''' <summary>
''' Every member has its own value, since card tags store the name and read it back. Jack to King
''' are 11 to 14, the plain play values; the trumps Eleven to TwentyOne follow King in order.
''' </summary>
Public Enum FaceValue
    Fool = 0
    Ace = 1
    Two = 2
    Three = 3
    Four = 4
    Five = 5
    Six = 6
    Seven = 7
    Eight = 8
    Nine = 9
    Ten = 10
    Jack = 11
    Knight = 12
    Queen = 13
    King = 14
    Eleven = 15
    Twelve = 16
    Thirteen = 17
    Fourteen = 18
    Fifteen = 19
    Sixteen = 20
    Seventeen = 21
    Eighteen = 22
    Nineteen = 23
    Twenty = 24
    TwentyOne = 25
End Enum
End Namespace
