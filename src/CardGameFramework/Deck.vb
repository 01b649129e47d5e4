' Builds a 78-card tarot deck in a fixed order, reorders it in place with Shuffle, and hands cards
' out from the front with Draw. All three work on one _cards list. The constructor fills it with
' 56 suited cards, 21 trumps and the Fool. Shuffle swaps positions within it, and Draw removes
' index 0, so the deck shrinks by one per call. Without a Shuffle first, cards come out in
' constructor order, starting with the clubs Ace.
Namespace CardGameFramework
Public Class Deck


    ''' <summary>
    ''' Ordered card store; index 0 is the card Draw returns next, and subclasses can reach it
    ''' directly.
    ''' </summary>
    Protected _cards As List(Of Card)

    ''' <summary>
    ''' Reads a card by position without removing it; after N draws the positions refer only to the
    ''' remaining cards, and a position outside 0 to Count - 1 throws from the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal position As Integer) As Card
        Get
            Return _cards(position)
        End Get
    End Property


    ''' <summary>
    ''' Fills the deck in the order clubs, spades, hearts, diamonds, trumps, Fool, and every card
    ''' gets True as its last argument.
    ''' </summary>
    Public Sub New()

        _cards = New List(Of Card)

        'trumps
        _cards.Add(New Card(Suit.Clubs, FaceValue.Ace, 1, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Two, 2, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Three, 3, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Four, 4, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Five, 5, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Six, 6, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Seven, 7, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Eight, 8, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Nine, 9, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Ten, 10, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Jack, 11, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Knight, 12, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.Queen, 13, True))
        _cards.Add(New Card(Suit.Clubs, FaceValue.King, 14, True))

        ' Spades repeat the clubs numbering, Ace 1 up through King 14.
        _cards.Add(New Card(Suit.Spades, FaceValue.Ace, 1, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Two, 2, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Three, 3, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Four, 4, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Five, 5, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Six, 6, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Seven, 7, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Eight, 8, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Nine, 9, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Ten, 10, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Jack, 11, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Knight, 12, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.Queen, 13, True))
        _cards.Add(New Card(Suit.Spades, FaceValue.King, 14, True))

        ' Hearts number their pip cards in reverse, Ace 10 down to Ten 1, while Jack to King keep
        ' 11 to 14 as in clubs.
        _cards.Add(New Card(Suit.Hearts, FaceValue.Ace, 10, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Two, 9, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Three, 8, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Four, 7, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Five, 6, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Six, 5, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Seven, 4, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Eight, 3, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Nine, 2, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Ten, 1, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Jack, 11, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Knight, 12, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.Queen, 13, True))
        _cards.Add(New Card(Suit.Hearts, FaceValue.King, 14, True))

        ' Diamonds use the same reversed pip numbering as hearts.
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Ace, 10, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Two, 9, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Three, 8, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Four, 7, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Five, 6, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Six, 5, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Seven, 4, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Eight, 3, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Nine, 2, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Ten, 1, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Jack, 11, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Knight, 12, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.Queen, 13, True))
        _cards.Add(New Card(Suit.Diamonds, FaceValue.King, 14, True))


        ' Trump N is numbered N times 100, so the trump Ace gets 100 and TwentyOne gets 2100.
        _cards.Add(New Card(Suit.Trumps, FaceValue.Ace, 100, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Two, 200, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Three, 300, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Four, 400, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Five, 500, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Six, 600, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Seven, 700, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Eight, 800, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Nine, 900, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Ten, 1000, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Eleven, 1100, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Twelve, 1200, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Thirteen, 1300, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Fourteen, 1400, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Fifteen, 1500, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Sixteen, 1600, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Seventeen, 1700, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Eighteen, 1800, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Nineteen, 1900, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.Twenty, 2000, True))
        _cards.Add(New Card(Suit.Trumps, FaceValue.TwentyOne, 2100, True))
        ' The Fool comes last with its own suit and number 0, bringing the total to 78.
        _cards.Add(New Card(Suit.Fool, FaceValue.Fool, 0, True))
    End Sub


    ''' <summary>
    ''' Removes and returns the front card; on an empty deck the list indexer throws
    ''' ArgumentOutOfRangeException before anything is removed.
    ''' </summary>
    Public Function Draw() As Card
        Dim topCard As Card = _cards(0)
        _cards.RemoveAt(0)
        Return topCard
    End Function

    ''' <summary>
    ''' Visits every position once and swaps it with a randomly chosen position anywhere in the
    ''' list, so a card may move more than once or stay where it is.
    ''' </summary>
    Public Sub Shuffle()
        Dim ctr As Integer
        Dim random As New System.Random()
        Dim randomIndex As Integer
        For ctr = 0 To _cards.Count - 1
            ' Next(Count) returns 0 to Count - 1, so with 78 cards ctr 0 may swap with 77, or with
            ' 0 itself, which changes nothing.
            randomIndex = random.Next(_cards.Count)
            SwapCard(ctr, randomIndex)
        Next
    End Sub


    ''' <summary>
    ''' Exchanges two cards through a temporary; equal indices leave the list unchanged, and an
    ''' index out of range throws.
    ''' </summary>
    Private Sub SwapCard(ByVal index1 As Integer, ByVal index2 As Integer)
        Dim cardTemp As Card = _cards(index1)
        _cards(index1) = _cards(index2)
        _cards(index2) = cardTemp

    End Sub

End Class
End Namespace
