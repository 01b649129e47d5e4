Public Class TarotHandTests

    ''' <summary>
    ''' A 24-card hand of the named cards, filled with plain cards of odd play value below the King,
    ''' which make no run, group or tarot card. Suits with a named card below the King give none.
    ''' </summary>
    Private Shared Function HandWith(ByVal ParamArray names() As String) As TarotHand
        Dim cards = DeckTests.DrawAll(New Deck)
        Dim hand As New TarotHand
        hand.Cards.AddRange(cards.Where(Function(c) names.Contains(c.ToString())))
        Assert.Equal(names.Length, hand.NumCards)
        Dim usedSuits = hand.Cards.Where(Function(c) c.PlayValue < 14).Select(Function(c) c.Suit).ToList()
        hand.Cards.AddRange(cards.Where(Function(c) c.Suit <= Suit.Diamonds And c.PlayValue Mod 2 = 1 _
                                            And c.PlayValue < 14 And Not usedSuits.Contains(c.Suit)).Take(24 - names.Length))
        Assert.Equal(24, hand.NumCards)
        Return hand
    End Function

    <Fact>
    Public Sub SortHandPutsTrumpsFirstThenEachSuitTogetherHighestFirst()
        ' The first player's share of a round-robin deal from a new deck.
        Dim deck As New Deck
        Dim hand As New TarotHand
        For n = 0 To 23
            hand.Cards.Add(deck.Draw())
            deck.Draw()
            deck.Draw()
        Next

        hand.SortHand(hand)

        Dim trumps = hand.Cards.TakeWhile(Function(c) c.Suit = Suit.Trumps).Count()
        Assert.Equal(hand.CountSuit(Suit.Trumps), trumps)
        Dim seen As New List(Of Suit)
        For x = 1 To 23
            Dim prev = hand.Cards(x - 1)
            Dim card = hand.Cards(x)
            If card.Suit = prev.Suit Then
                Assert.True(card.PlayValue < prev.PlayValue, card.ToString() + " after " + prev.ToString())
            Else
                seen.Add(prev.Suit)
                Assert.DoesNotContain(card.Suit, seen)
            End If
        Next
    End Sub

    <Theory>
    <InlineData(3, 5)>
    <InlineData(4, 10)>
    <InlineData(5, 15)>
    Public Sub GetMeldScoresHighAndLowTrumpGroups(ByVal count As Integer, ByVal points As Integer)
        Dim high = {"Seventeen", "Eighteen", "Nineteen", "Twenty", "TwentyOne"}.Take(count).Select(Function(f) f + " of Trumps")
        Dim hand = HandWith(high.ToArray())
        hand.GetMeld(hand)
        Assert.Equal(points, hand.HiTrump)
        Assert.Equal(0, hand.LoTrump)

        Dim low = {"Two", "Three", "Four", "Five", "Ace"}.Take(count).Select(Function(f) f + " of Trumps")
        hand = HandWith(low.ToArray())
        hand.GetMeld(hand)
        Assert.Equal(points, hand.LoTrump)
        Assert.Equal(0, hand.HiTrump)
    End Sub

    <Fact>
    Public Sub GetMeldScoresTheTarotGroup()
        ' The Fool, trump 21 and trump Ace count with the Kings of every suit.
        Dim hand = HandWith("Fool", "TwentyOne of Trumps", "King of Hearts")
        hand.GetMeld(hand)
        Assert.Equal(15, hand.TarotTrump)

        hand = HandWith("Fool", "TwentyOne of Trumps", "Ace of Trumps", "King of Clubs", "King of Spades", "King of Hearts")
        hand.GetMeld(hand)
        Assert.Equal(30, hand.TarotTrump)
    End Sub

    <Theory>
    <InlineData("Ace,Two,Three,Four", "Clubs", 5, 0, 0)>
    <InlineData("Knight,Jack,Ace,Two,Three,Four,Five", "Hearts", 0, 10, 0)>
    <InlineData("Ace,Two,Three,Four,Five,Six,Seven,Eight,Nine,Ten", "Spades", 0, 0, 15)>
    Public Sub GetMeldScoresRunsInOneSuit(ByVal faces As String, ByVal suitName As String, ByVal seq4 As Integer, ByVal seq7 As Integer, ByVal seq10 As Integer)
        ' In Hearts the pips run backwards, so the Jack sits above the Ace.
        Dim hand = HandWith(faces.Split(","c).Select(Function(f) f + " of " + suitName).ToArray())
        hand.GetMeld(hand)
        Assert.Equal(seq4, hand.Seq4)
        Assert.Equal(seq7, hand.Seq7)
        Assert.Equal(seq10, hand.Seq10)
    End Sub

    <Fact>
    Public Sub GetMeldKeepsRunsOfNeighbouringSuitsApart()
        ' Sorted, the Spades Three, Two and Ace sit just before the Clubs King, Queen and Knight:
        ' two runs of three, not one of six. Middle trumps fill the hand without meld.
        Dim middle = {"Six", "Seven", "Eight", "Nine", "Ten", "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen"}
        Dim hand = HandWith(middle.Select(Function(f) f + " of Trumps").Concat(
            {"Three of Spades", "Two of Spades", "Ace of Spades", "King of Clubs", "Queen of Clubs", "Knight of Clubs"}).ToArray())
        hand.GetMeld(hand)
        Assert.Equal(0, hand.Seq4)
    End Sub

    <Fact>
    Public Sub GetMeldScoresNothingForAHandWithNoMeld()
        Dim hand = HandWith()
        hand.GetMeld(hand)
        Assert.Equal(0, hand.HiTrump + hand.LoTrump + hand.TarotTrump + hand.Seq4 + hand.Seq7 + hand.Seq10)
    End Sub

End Class
