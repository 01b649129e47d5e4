Public Class DeckTests

    ''' <summary>
    ''' Draws every card; a 79th Draw throws, so the deck held exactly these.
    ''' </summary>
    Friend Shared Function DrawAll(ByVal deck As Deck) As List(Of Card)
        Dim cards As New List(Of Card)
        For n = 1 To 78
            cards.Add(deck.Draw())
        Next
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() deck.Draw())
        Return cards
    End Function

    <Fact>
    Public Sub NewDeckHoldsTheSeventyEightCardsAndDrawTakesFromTheFront()
        Dim deck As New Deck
        Dim first As Card = deck(0)
        Dim second As Card = deck(1)
        Assert.Same(first, deck.Draw())
        Assert.Same(second, deck(0))

        Dim cards = DrawAll(New Deck)
        Assert.Equal(78, cards.Select(Function(c) c.Suit.ToString() + c.FaceVal.ToString()).Distinct().Count())
        For Each plain In {Suit.Clubs, Suit.Spades, Suit.Hearts, Suit.Diamonds}
            Assert.Equal(14, cards.Where(Function(c) c.Suit = plain).Count())
        Next
        Assert.Equal(21, cards.Where(Function(c) c.Suit = Suit.Trumps).Count())
        Assert.Single(cards.Where(Function(c) c.Suit = Suit.Fool And c.FaceVal = FaceValue.Fool))
    End Sub

    <Fact>
    Public Sub ShuffleKeepsTheSameSeventyEightCards()
        Dim shuffled As New Deck
        shuffled.Shuffle()
        Dim names = DrawAll(shuffled).Select(Function(c) c.ToString()).ToList()
        Assert.Equal(DrawAll(New Deck).Select(Function(c) c.ToString()).OrderBy(Function(n) n), names.OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub EveryCardHasItsOwnNameAndTheFoolIsJustFool()
        Dim cards = DrawAll(New Deck)
        Dim names = cards.Select(Function(c) c.ToString()).ToList()
        Assert.Equal(78, names.Distinct().Count())
        Assert.Contains("King of Hearts", names)
        Assert.Contains("Twelve of Trumps", names)
        ' Card tags store the face by name: Fool, Ace to King and Eleven to TwentyOne, 26 in all.
        Assert.Equal(26, cards.Select(Function(c) c.FaceVal.ToString()).Distinct().Count())
        ' The Fool is named by its face alone, whatever suit it holds.
        Assert.Equal("Fool", New Card(Suit.Clubs, FaceValue.Fool, 0, True).ToString())
        Assert.Contains("Fool", names)
    End Sub

End Class
