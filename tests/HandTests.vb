''' <summary>
''' Tests the card queries of a Hand: an empty hand first, then the same queries after a Jack and a
''' Two of Hearts and the trump Eleven are added straight to Cards.
''' </summary>
Public Class HandTests

    <Fact>
    Public Sub ContainsCardContainsSuitAndCountSuitReadTheHand()
        Dim hand As New Hand
        ' An empty hand gives false and zero for every query.
        Assert.False(hand.ContainsCard(Suit.Hearts, FaceValue.Jack))
        Assert.False(hand.ContainsSuit(Suit.Hearts))
        Assert.Equal(0, hand.CountSuit(Suit.Hearts))

        hand.Cards.Add(New Card(Suit.Hearts, FaceValue.Jack, 11, True))
        hand.Cards.Add(New Card(Suit.Hearts, FaceValue.Two, 9, True))
        hand.Cards.Add(New Card(Suit.Trumps, FaceValue.Eleven, 1100, True))
        Assert.True(hand.ContainsCard(Suit.Hearts, FaceValue.Jack))
        ' Both suit and face must match; the trump Eleven is no Jack.
        Assert.False(hand.ContainsCard(Suit.Trumps, FaceValue.Jack))
        Assert.False(hand.ContainsCard(Suit.Hearts, FaceValue.Eleven))
        Assert.True(hand.ContainsSuit(Suit.Trumps))
        Assert.False(hand.ContainsSuit(Suit.Clubs))
        ' Counts the Jack and the Two of Hearts; the trump is left out.
        Assert.Equal(2, hand.CountSuit(Suit.Hearts))
        Assert.Equal(0, hand.CountSuit(Suit.Diamonds))
    End Sub

End Class
