''' <summary>
''' A seat at the table (or the kitty): its hand, whether it deals, and the deck of the deal.
''' </summary>
Public Class Player

    Public Property Hand As New CardGameFramework.TarotHand
    Public Property IsDealer As Boolean
    Public Property CurrentDeck As CardGameFramework.Deck

    ''' <summary>
    ''' An empty hand for the next deal, its meld scores back at 0.
    ''' </summary>
    Public Sub NewHand()
        Hand = New CardGameFramework.TarotHand
    End Sub

End Class
