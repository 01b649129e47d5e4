' Scores a 24-card tarot hand. GetMeld counts trump groups and writes the resulting points into
' the hand's meld properties. It then calls SortHand so that descending same-suit runs can be
' found by comparing neighbours. Both methods act on the hand passed in, not on the instance they
' are called on. Both index cards 0 to 23, so a hand with fewer than 24 cards throws.
Namespace CardGameFramework
Public Class TarotHand
    Inherits Hand


    ''' <summary>
    ''' Bubble sort into descending order of a key, the suit's enum value plus the card's play
    ''' value, with the key array and card list swapped in step.
    ''' </summary>
    Public Sub SortHand(ByVal aHand As TarotHand)

        Dim tempValue(23) As Integer
        Dim tempCard As Card
        Dim tempItem As Integer

        For X As Integer = 0 To 23
            tempValue(X) = CInt(aHand.Cards(X).Suit) + aHand.Cards(X).PlayValue

        Next

        ' Makes 24 passes over the 23 adjacent pairs; the strict < leaves equal keys in their
        ' order, and keys 3 then 7 become 7 then 3.
        For X As Integer = 1 To 24
            For Y As Integer = 1 To 23

                If (tempValue(Y - 1) < tempValue(Y)) Then
                    tempCard = aHand.Cards(Y - 1)
                    tempItem = tempValue(Y - 1)
                    aHand.Cards(Y - 1) = aHand.Cards(Y)
                    tempValue(Y - 1) = tempValue(Y)
                    aHand.Cards(Y) = tempCard
                    tempValue(Y) = tempItem

                End If

            Next

        Next

    End Sub

    Public Sub GetMeld(ByVal otherHand As TarotHand)
        Dim alloccurances As String
        Dim firstarray() As String
        Dim meldtotal As Integer = 0
        Dim hitrumpcount As Integer = 0 '2 for low trump recieving 5 points
        Dim lotrumpcount As Integer = 0
        Dim tarottrump As Integer = 0
        Dim medfacesuit As Integer = 0
        Dim lofacesuit As Integer = 0
        Dim longseq As Integer = 0


        For Each thisCard As Card In otherHand.Cards
            If thisCard.Suit = Suit.Trumps Then
                ' These comparisons follow FaceValue enum order: high trumps rank above Sixteen,
                ' and low ones fall strictly between Fool and Six.
                If thisCard.FaceVal > FaceValue.Sixteen Then hitrumpcount = hitrumpcount + 1
                If thisCard.FaceVal < FaceValue.Six And thisCard.FaceVal > FaceValue.Fool Then lotrumpcount = lotrumpcount + 1
                ' Trump TwentyOne and trump Ace each add one to the tarot group.
                If thisCard.FaceVal = FaceValue.TwentyOne Or thisCard.FaceVal = FaceValue.Ace Then tarottrump = tarottrump + 1

            End If
            ' Kings of every suit and the Fool, which has a suit of its own, count toward the
            ' tarot group, along with the trumps counted above.
            If thisCard.FaceVal = FaceValue.King Or thisCard.FaceVal = FaceValue.Fool Then
                tarottrump = tarottrump + 1
            End If

        Next

        ' Counts below 3 score 0, and 3, 4 or 5 score 5, 10 or 15; a count above 5 matches no case
        ' and leaves HiTrump at its earlier value.
        Select Case hitrumpcount

            Case Is < 3
                otherHand.HiTrump = 0
            Case 3
                meldtotal = meldtotal + 5
                otherHand.HiTrump = 5
            Case 4
                meldtotal = meldtotal + 10
                otherHand.HiTrump = 10
            Case 5
                meldtotal = meldtotal + 15
                otherHand.HiTrump = 15

        End Select

        Select Case lotrumpcount
            Case Is < 3
                otherHand.LoTrump = 0
            Case 3
                meldtotal = meldtotal + 5
                otherHand.LoTrump = 5
            Case 4
                meldtotal = meldtotal + 10
                otherHand.LoTrump = 10
            Case 5
                meldtotal = meldtotal + 15
                otherHand.LoTrump = 15
        End Select

        ' Three to five group cards score 15, and six or more score 30.
        Select Case tarottrump
            Case Is < 3
                otherHand.TarotTrump = 0
            Case 3, 4, 5
                meldtotal = meldtotal + 15
                otherHand.TarotTrump = 15
            Case Is > 5
                meldtotal = meldtotal + 30
                otherHand.TarotTrump = 30
        End Select

        ' Sorting first puts the cards in descending key order, which the run scan below relies
        ' on.
        SortHand(otherHand)
        alloccurances = ""

        ' Each same-suit neighbour pair adds "a" when play value drops by exactly 1, otherwise
        ' "/". Pairs of different suits add "/" too, so runs of two suits stay apart.
        For X As Integer = 1 To 23
            If otherHand.Cards(X).Suit = otherHand.Cards(X - 1).Suit Then
                If otherHand.Cards(X).PlayValue = otherHand.Cards(X - 1).PlayValue - 1 Then
                    alloccurances = alloccurances & "a"

                Else
                    alloccurances = alloccurances & "/"

                End If

            Else
                alloccurances = alloccurances & "/"
            End If
        Next

        ' Each piece is a string of a's, and length n means n + 1 cards in a row, so lengths 3-5,
        ' 6-8 and 9 or more mark runs of 4-6, 7-9 and 10 or more cards.
        firstarray = Split(alloccurances, "/")

        For Each x As String In firstarray

            If x.Length > 8 Then longseq = longseq + 1
            If x.Length > 5 And x.Length < 9 Then medfacesuit = medfacesuit + 1
            If x.Length > 2 And x.Length < 6 Then lofacesuit = lofacesuit + 1

        Next

        ' For example, pieces of lengths 6, 3 and 3 give Seq10 0, Seq7 10 and Seq4 10; these three
        ' properties are overwritten on every call.
        otherHand.Seq10 = 15 * longseq
        meldtotal = meldtotal + 15 * longseq

        otherHand.Seq7 = 10 * medfacesuit
        meldtotal = meldtotal + 10 * medfacesuit

        otherHand.Seq4 = 5 * lofacesuit
        meldtotal = meldtotal + 5 * lofacesuit

    End Sub


End Class
End Namespace
