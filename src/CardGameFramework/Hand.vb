' Holds a list of cards plus six integer meld scores that TarotHand.GetMeld writes and callers
' read back. The three queries scan the list from the front. All of them see whatever list the
' Cards setter last installed.
Namespace CardGameFramework
Public Class Hand

    ''' <summary>
    ''' Starts empty, so before any card is added NumCards is 0 and the queries return False or 0.
    ''' </summary>
    Protected _cards As List(Of Card) = New List(Of Card)
    Private _lotrump As Integer
    Private _hitrump As Integer
    Private _tarottrump As Integer
    Private _seq4 As Integer
    Private _seq7 As Integer
    Private _seq10 As Integer

    ''' <summary>
    ''' The setter stores the caller's list reference itself, so later changes to that list show up
    ''' here, and the getter hands out the live list that GetMeld sorts.
    ''' </summary>
    Public Property Cards() As List(Of Card)
        Get
            Return _cards
        End Get
        Set(ByVal value As List(Of Card))
            _cards = value
        End Set
    End Property

    Public ReadOnly Property NumCards() As Integer
        Get
            Return _cards.Count
        End Get
    End Property


    ''' <summary>
    ''' GetMeld stores 0, 5, 10 or 15 here and in HiTrump, while TarotTrump gets 0, 15 or 30.
    ''' </summary>
    Public Property LoTrump() As Integer
        Get
            Return _lotrump
        End Get
        Set(value As Integer)
            _lotrump = value
        End Set
    End Property

    Public Property HiTrump() As Integer
        Get
            Return _hitrump
        End Get
        Set(value As Integer)
            _hitrump = value
        End Set
    End Property

    Public Property TarotTrump() As Integer
        Get
            Return _tarottrump
        End Get
        Set(value As Integer)
            _tarottrump = value
        End Set
    End Property

    ''' <summary>
    ''' Seq4, Seq7 and Seq10 hold 5, 10 and 15 points per qualifying run, so two qualifying runs
    ''' give Seq4 10.
    ''' </summary>
    Public Property Seq4() As Integer
        Get
            Return _seq4
        End Get
        Set(value As Integer)
            _seq4 = value
        End Set
    End Property

    Public Property Seq7() As Integer
        Get
            Return _seq7
        End Get
        Set(value As Integer)
            _seq7 = value
        End Set
    End Property

    Public Property Seq10() As Integer
        Get
            Return _seq10
        End Get
        Set(value As Integer)
            _seq10 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when a single card matches both suit and face value; VB's And evaluates
    ''' both comparisons for each card checked.
    ''' </summary>
    Public Function ContainsCard(ByVal mysuit As Suit, ByVal item As FaceValue) As Boolean

        For Each i As Card In _cards
            If i.FaceVal = item And i.Suit = mysuit Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function ContainsSuit(ByVal mysuit As Suit) As Boolean


        For Each i As Card In _cards
            If i.Suit = mysuit Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Counts every card of the suit, giving 0 for an empty hand.
    ''' </summary>
    Public Function CountSuit(ByVal mysuit As Suit) As Integer
        Dim suitcount As Integer = 0
        For Each i As Card In _cards
            If i.Suit = mysuit Then
                suitcount = suitcount + 1
            End If
        Next
        Return suitcount
    End Function
End Class
End Namespace
