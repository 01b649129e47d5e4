' Runs a three-player tarot-deck card game in a WPF window. The human (You) plays against computer
' players West and East, and a fourth Player object holds the six-card kitty. A hand runs from
' Deal through the kitty exchange, either by the human dealer's clicks or by ChooseFromKitty for a
' computer dealer, then to ShowMeld and PlayLoop. Each trick gathers three cards in the shared
' trick list: the human's card comes from a click checked by ValidCard, and the computer cards
' come from PlayFirst, PlaySecond and PlayThird. Continue scores the trick with Points and moves
' its cards into waste; once waste holds 72 cards it ends the hand, adds the winner's margin to
' the game score and checks for a game winner. Card identity passes from model to screen as Image
' tags written by LoadCard and parsed back by CfromTag, and the meld and total labels also store
' points that later scoring reads back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Text
Imports System.Windows.Input
Imports System.IO
Imports System.Media


''' <summary>
''' Interaction logic for MainWindow.xaml
'''
''' </summary>
Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' fields for player objects
    ''' </summary>
    Dim _You As New Player
    Dim _West As New Player
    Dim _East As New Player
    ''' <summary>
    ''' Only the Hand of _dog is used: it holds the six-card kitty, and the exchange code swaps
    ''' cards between it and a player's hand by position.
    ''' </summary>
    Dim _dog As New Player


    Dim _deck As New CardGameFramework.Deck


    Dim numBase As Integer


    ''' <summary>
    ''' Fields for the Card for exchanging with the dog
    ''' </summary>

    Dim Xin As Integer = 0
    ''' The Index of the Cards moved into the dog's hand
    Dim Xout As Integer = 0
    ''' The Index of the Cards removed from human's hand
    Dim IndexOut(5) As Integer
    ''' <summary>
    ''' IndexOut and IndexIn each have six slots (0 to 5) holding 1-based image numbers (ppbN and
    ''' dpbN) of the chosen hand and kitty cards. Slots 0 to count-1 are filled and the rest stay 0,
    ''' which ExchangeButton_Click treats as empty. Slot x of one array is swapped with slot x of
    ''' the other.
    ''' </summary>
    Dim IndexIn(5) As Integer

    ''' <summary>
    ''' True while the human dealer is choosing cards to swap; ppb1_Click uses it to decide between
    ''' selecting a card for the exchange and playing it to the trick.
    ''' </summary>
    Dim exchange As Boolean = True

    ''' <summary>
    ''' Points from tricks won in the current hand, zeroed by DealNewGame. A player's displayed
    ''' total is these plus the meld value stored in that player's meld label.
    ''' </summary>
    Dim YTrickPoints As Integer
    Dim ETrickPoints As Integer
    Dim WTrickPoints As Integer
    ''' <summary>
    ''' The trick in progress, in play order starting with the leader; ValidCard, PlaySecond,
    ''' PlayThird and Points all read position 0 as the lead, 1 as the second card and 2 as the
    ''' third.
    ''' </summary>
    Private trick As New List(Of CardGameFramework.Card)
    ''' <summary>
    ''' Cards of finished tricks in this hand. PlayFirst reads it to tell which higher cards and
    ''' trumps are already gone, and Btn_Continue_Click ends the hand when it reaches 72 cards (24
    ''' tricks of 3).
    ''' </summary>
    Private waste As New List(Of CardGameFramework.Card)

    ''' <summary>
    ''' Add the card images to the interface
    ''' </summary>
    Private Sub LoadCardSkinImages()
        ' Index i of _playerCards is image ppb(i+1) and shows the human's Hand.Cards(i); the
        ' exchange and reload loops depend on this one-to-one order. Must run after
        ' InitializeComponent, since the named images exist only then.
        _playerCards = New Image() {ppb1, ppb2, ppb3, ppb4, ppb5, ppb6, ppb7, ppb8, ppb9, ppb10, ppb11, ppb12, _
                                      ppb13, ppb14, ppb15, ppb16, ppb17, ppb18, ppb19, ppb20, ppb21, ppb22, ppb23, ppb24}
        ' Index i of _dogCards is dpb(i+1) and shows kitty card i, so a dpb number minus one is a
        ' kitty position.
        _dogCards = New Image() {dpb1, dpb2, dpb3, dpb4, dpb5, dpb6}
    End Sub

#Region "Game Flow functions"
    ''' <summary>
    ''' Only a human dealer gets the exchange prompt and button; the side labels stay hidden until
    ''' ExchangeButton_Click shows them again.
    ''' </summary>
    Private Sub SetUpGameInPlay()
        btnDeal.IsEnabled = False
        _newHand = False
        If _You.IsDealer = True Then
            PlayerNameLabel.Content = "Click cards to exchange kitty/hand"
            Label17.Visibility = Windows.Visibility.Hidden
            Label18.Visibility = Windows.Visibility.Hidden
            btnExchange.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Passes the deal You to East to West to You, and zeroes only the per-hand labels; the game
    ''' scores in LYScore, LEScore and LWScore carry over to the next hand.
    ''' </summary>
    Private Sub PlayNextHand()
        _newGame = True
        _newHand = False
        btnDeal.IsEnabled = True
        If _You.IsDealer Then
            _East.IsDealer = True
            _You.IsDealer = False
            ' t1 is East's label, t2 the human's and t3 West's: the new dealer's label turns light
            ' blue and the old dealer's white.
            t1.Foreground = Brushes.LightBlue
            t2.Foreground = Brushes.White

        ElseIf _West.IsDealer Then
            _You.IsDealer = True
            _West.IsDealer = False
            t2.Foreground = Brushes.LightBlue
            t3.Foreground = Brushes.White

        ElseIf _East.IsDealer Then
            _East.IsDealer = False
            _West.IsDealer = True
            t3.Foreground = Brushes.LightBlue
            t1.Foreground = Brushes.White

        End If


        ' These labels also hold the numbers that Points and Btn_Continue_Click read back with
        ' CInt, so each must be reset to a numeric string rather than emptied.
        LYTotal.Content = "0"
        LWTotal.Content = "0"
        LETotal.Content = "0"

        LWLoTrump.Content = "0"
        LELoTrump.Content = "0"
        LYLoTrump.Content = "0"

        LWHiTrump.Content = "0"
        LEHiTrump.Content = "0"
        LYHiTrump.Content = "0"

        LWTarotTrump.Content = "0"
        LETarotTrump.Content = "0"
        LYTarotTrump.Content = "0"

        LWSeq10.Content = "0"
        LESeq10.Content = "0"
        LYSeq10.Content = "0"

        LWSeq7.Content = "0"
        LESeq7.Content = "0"
        LYSeq7.Content = "0"

        LWSeq4.Content = "0"
        LESeq4.Content = "0"
        LYSeq4.Content = "0"

        LWMeld.Content = "0"
        LEMeld.Content = "0"
        LYMeld.Content = "0"


        PlayerNameLabel.Content = "Click Deal for next hand"

        Label18.Content = "West"
        Label17.Content = "East"

    End Sub

    Private Sub SetUpNewGame()
        btnDeal.IsEnabled = True
        ' A new game always starts with the human dealing, and t2, the human's label, highlighted.
        _You.IsDealer = True
        _West.IsDealer = False
        _East.IsDealer = False
        _newGame = True
        _newHand = False
        t1.Foreground = Brushes.White
        t2.Foreground = Brushes.LightBlue
        t3.Foreground = Brushes.White
    End Sub
#End Region ' Funcs related to game flow.

#Region "Player Object related functions"


    ''' <summary>
    ''' Given an Image Object and a card Object, displays the image on the interface
    ''' </summary>
    ''' <param name="pb"></param>
    ''' <param name="c"></param>
    ''' <remarks></remarks>
    Private Sub LoadCard(ByVal pb As System.Windows.Controls.Image, ByVal c As CardGameFramework.Card)

        ' Builds a relative image path from suit prefix, face number and folder, e.g. the Queen of
        ' Hearts with TrumpSet 1 gives "/Images/Cards1/he_13.gif". Any exception raised while
        ' building or loading lands in the Catch and shows a message box instead of propagating.
        Try
            Dim sb As New System.Text.StringBuilder()

            Select Case c.Suit
                Case CardGameFramework.Suit.Diamonds
                    sb.Append("di_")
                Case CardGameFramework.Suit.Hearts
                    sb.Append("he_")
                Case CardGameFramework.Suit.Spades
                    sb.Append("sp_")
                Case CardGameFramework.Suit.Clubs
                    sb.Append("cl_")
                Case CardGameFramework.Suit.Trumps
                    sb.Append("tr_")
                Case CardGameFramework.Suit.Fool
                    sb.Clear()
            End Select
            ' Plain suits number the Ace as 1 and the courts 11 (Jack) to 14 (King), while trumps
            ' use their own numbers 1 to 21. A card of suit Fool passes through the plain branch
            ' without a match and is handled below.
            If c.Suit <> CardGameFramework.Suit.Trumps Then
                Select Case c.FaceVal
                    Case CardGameFramework.FaceValue.Ace
                        sb.Append("1")
                    Case CardGameFramework.FaceValue.King
                        sb.Append("14")
                    Case CardGameFramework.FaceValue.Queen
                        sb.Append("13")
                    Case CardGameFramework.FaceValue.Knight
                        sb.Append("12")
                    Case CardGameFramework.FaceValue.Jack
                        sb.Append("11")
                    Case CardGameFramework.FaceValue.Ten
                        sb.Append("10")
                    Case CardGameFramework.FaceValue.Nine
                        sb.Append("9")
                    Case CardGameFramework.FaceValue.Eight
                        sb.Append("8")
                    Case CardGameFramework.FaceValue.Seven
                        sb.Append("7")
                    Case CardGameFramework.FaceValue.Six
                        sb.Append("6")
                    Case CardGameFramework.FaceValue.Five
                        sb.Append("5")
                    Case CardGameFramework.FaceValue.Four
                        sb.Append("4")
                    Case CardGameFramework.FaceValue.Three
                        sb.Append("3")
                    Case CardGameFramework.FaceValue.Two
                        sb.Append("2")

                End Select
            Else
                Select Case c.FaceVal
                    Case CardGameFramework.FaceValue.Ace
                        sb.Append("1")
                    Case CardGameFramework.FaceValue.Fifteen
                        sb.Append("15")
                    Case CardGameFramework.FaceValue.Sixteen
                        sb.Append("16")
                    Case CardGameFramework.FaceValue.Seventeen
                        sb.Append("17")
                    Case CardGameFramework.FaceValue.Eighteen
                        sb.Append("18")
                    Case CardGameFramework.FaceValue.Nineteen
                        sb.Append("19")
                    Case CardGameFramework.FaceValue.Twenty
                        sb.Append("20")
                    Case CardGameFramework.FaceValue.TwentyOne
                        sb.Append("21")
                    Case CardGameFramework.FaceValue.Fourteen
                        sb.Append("14")
                    Case CardGameFramework.FaceValue.Thirteen
                        sb.Append("13")
                    Case CardGameFramework.FaceValue.Twelve
                        sb.Append("12")
                    Case CardGameFramework.FaceValue.Eleven
                        sb.Append("11")
                    Case CardGameFramework.FaceValue.Ten
                        sb.Append("10")
                    Case CardGameFramework.FaceValue.Nine
                        sb.Append("9")
                    Case CardGameFramework.FaceValue.Eight
                        sb.Append("8")
                    Case CardGameFramework.FaceValue.Seven
                        sb.Append("7")
                    Case CardGameFramework.FaceValue.Six
                        sb.Append("6")
                    Case CardGameFramework.FaceValue.Five
                        sb.Append("5")
                    Case CardGameFramework.FaceValue.Four
                        sb.Append("4")
                    Case CardGameFramework.FaceValue.Three
                        sb.Append("3")
                    Case CardGameFramework.FaceValue.Two
                        sb.Append("2")

                End Select
            End If
            ' A Fool face always ends up as tr_0, replacing whatever the suit and face steps
            ' built.
            If c.FaceVal = CardGameFramework.FaceValue.Fool Then
                sb.Clear()
                sb.Append("tr_0")
            End If
            sb.Append(".gif")

            Dim dir As String = ""
            ' TrumpSet chooses the artwork: trumps have three folders (0, 1, 2) while plain cards
            ' have two, set 2 reusing set 0's plain cards. Any other value leaves dir empty, and
            ' the path is just the file name.
            If c.Suit = CardGameFramework.Suit.Trumps Then
                Select Case My.Settings.TrumpSet
                    Case 0
                        dir = "/Images/Cards/"
                    Case 1
                        dir = "/Images/Cards1/"
                    Case 2
                        dir = "Images/Cards3/"
                End Select
            Else
                Select Case My.Settings.TrumpSet
                    Case 0, 2
                        dir = "/Images/Cards/"
                    Case 1
                        dir = "/Images/Cards1/"
                End Select

            End If


            Dim backdir As String = "/Images/Cards/back0.gif"

            sb.Insert(0, dir)
            ' A face-down card replaces the whole path with the single back image, so the back is
            ' the same in every set.
            If c.IsCardUp = False Then
                sb.Replace(sb.ToString, backdir)
            End If
            Dim newCard As New BitmapImage
            newCard.BeginInit()
            newCard.UriSource = New Uri(sb.ToString, UriKind.Relative)
            ' DecodePixelWidth has WPF decode the bitmap at 83 pixels wide rather than at full
            ' size, which keeps memory low for the many card images.
            newCard.DecodePixelWidth = 83
            newCard.EndInit()
            pb.Source = newCard


            ' For plain-suit court cards the face text is pinned to the court name that CfromTag
            ' checks, whatever FaceVal.ToString returns.
            Dim ss As String = c.FaceVal.ToString
            If c.Suit <> CardGameFramework.Suit.Trumps And c.FaceVal = CardGameFramework.FaceValue.Jack Then ss = "Jack"
            If c.Suit <> CardGameFramework.Suit.Trumps And c.FaceVal = CardGameFramework.FaceValue.Knight Then ss = "Knight"
            If c.Suit <> CardGameFramework.Suit.Trumps And c.FaceVal = CardGameFramework.FaceValue.Queen Then ss = "Queen"
            If c.Suit <> CardGameFramework.Suit.Trumps And c.FaceVal = CardGameFramework.FaceValue.King Then ss = "King"


            ' CfromTag parses this "<face> <suit>" tag back into a card when the image is clicked,
            ' and the Fool's tag is just "Fool". Changing the format breaks ppb1_Click.
            pb.Tag = ss + " " + c.Suit.ToString
            If c.FaceVal = CardGameFramework.FaceValue.Fool Then pb.Tag = "Fool"
        Catch
            MsgBox("Card images are not loading correctly.  Make sure all card images are in the right location.")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a Card Object given the tag of the Image Object if the image is proper
    ''' </summary>
    ''' <param name="tstr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CfromTag(ByVal tstr As String) As CardGameFramework.Card
        ' Rebuilds a card from a "<face> <suit>" tag and assigns PlayValue by suit: black suits
        ' rank Ace 1 to Ten 10, red suits reverse the pips (Ace 10 down to Ten 1), courts are 11
        ' to 14 in any plain suit, and trumps are 100 times their number. ValidCard and Points
        ' compare these values with those of cards dealt from the deck, so both sources must
        ' agree.
        Dim ss() As String
        ' Starts as a face-up Ace of Clubs; a suit or face word that no branch below matches
        ' leaves that part of the default in place.
        Dim cc As New CardGameFramework.Card(CardGameFramework.Suit.Clubs, CardGameFramework.FaceValue.Ace, 1, True)

        If tstr = "Fool" Then

            cc.Suit = CardGameFramework.Suit.Fool
            cc.FaceVal = CardGameFramework.FaceValue.Fool
            cc.PlayValue = 0
            cc.IsCardUp = True

            Return cc
        End If
        ' Split with a limit of 2 keeps everything after the first space as the suit word. A tag
        ' with no space makes ss(1) fail with an index error.
        ss = Split(tstr, " ", 2)
        Dim s As String
        s = Trim(ss(1))

        ' Suit words match the Suit names that LoadCard writes with Suit.ToString.
        If s = "Trumps" Then
            cc.Suit = CardGameFramework.Suit.Trumps
        ElseIf s = "Clubs" Then
            cc.Suit = CardGameFramework.Suit.Clubs
        ElseIf s = "Spades" Then
            cc.Suit = CardGameFramework.Suit.Spades
        ElseIf s = "Hearts" Then
            cc.Suit = CardGameFramework.Suit.Hearts
        ElseIf s = "Diamonds" Then
            cc.Suit = CardGameFramework.Suit.Diamonds
        End If

        s = Trim(ss(0))
        If s = "Fool" Then
            cc.FaceVal = CardGameFramework.FaceValue.Fool
            cc.PlayValue = 0
        ElseIf s = "Ace" Then
            cc.FaceVal = CardGameFramework.FaceValue.Ace
            cc.PlayValue = 1
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 10
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 100
        ElseIf s = "Two" Then
            cc.FaceVal = CardGameFramework.FaceValue.Two
            cc.PlayValue = 2
            ' Example: "Two Hearts" first gets 2 and is then raised to 9 by the red-suit line;
            ' "Two Clubs" keeps 2 and "Two Trumps" becomes 200.
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 9
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 200
        ElseIf s = "Three" Then
            cc.FaceVal = CardGameFramework.FaceValue.Three
            cc.PlayValue = 3
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 8
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 300
        ElseIf s = "Four" Then
            cc.FaceVal = CardGameFramework.FaceValue.Four
            cc.PlayValue = 4
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 7
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 400

        ElseIf s = "Five" Then
            cc.FaceVal = CardGameFramework.FaceValue.Five
            cc.PlayValue = 5
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 6
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 500

        ElseIf s = "Six" Then
            cc.FaceVal = CardGameFramework.FaceValue.Six
            cc.PlayValue = 6
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 5
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 600
        ElseIf s = "Seven" Then
            cc.FaceVal = CardGameFramework.FaceValue.Seven
            cc.PlayValue = 7
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 4
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 700
        ElseIf s = "Eight" Then
            cc.FaceVal = CardGameFramework.FaceValue.Eight
            cc.PlayValue = 8
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 3
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 800
        ElseIf s = "Nine" Then
            cc.FaceVal = CardGameFramework.FaceValue.Nine
            cc.PlayValue = 9
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 2
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 900
        ElseIf s = "Ten" Then
            cc.FaceVal = CardGameFramework.FaceValue.Ten
            cc.PlayValue = 10
            If cc.Suit = CardGameFramework.Suit.Diamonds Or cc.Suit = CardGameFramework.Suit.Hearts Then cc.PlayValue = 1
            If cc.Suit = CardGameFramework.Suit.Trumps Then cc.PlayValue = 1000
        ElseIf s = "Jack" Then
            cc.FaceVal = CardGameFramework.FaceValue.Jack
            ' Courts keep 11 to 14 in every plain suit; the red-suit reversal applies to pip cards
            ' only.
            cc.PlayValue = 11
        ElseIf s = "Knight" Then
            cc.FaceVal = CardGameFramework.FaceValue.Knight
            cc.PlayValue = 12
        ElseIf s = "Queen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Queen
            cc.PlayValue = 13
        ElseIf s = "King" Then
            cc.FaceVal = CardGameFramework.FaceValue.King
            cc.PlayValue = 14

        ElseIf s = "Eleven" Then
            ' Faces Eleven to TwentyOne occur only as trumps, so they take the trump scale
            ' directly: Eleven is 1100, up to TwentyOne at 2100.
            cc.FaceVal = CardGameFramework.FaceValue.Eleven
            cc.PlayValue = 1100
        ElseIf s = "Twelve" Then
            cc.FaceVal = CardGameFramework.FaceValue.Twelve
            cc.PlayValue = 1200
        ElseIf s = "Thirteen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Thirteen
            cc.PlayValue = 1300
        ElseIf s = "Fourteen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Fourteen
            cc.PlayValue = 1400
        ElseIf s = "Fifteen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Fifteen
            cc.PlayValue = 1500
        ElseIf s = "Sixteen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Sixteen
            cc.PlayValue = 1600
        ElseIf s = "Seventeen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Seventeen
            cc.PlayValue = 1700
        ElseIf s = "Eighteen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Eighteen
            cc.PlayValue = 1800
        ElseIf s = "Nineteen" Then
            cc.FaceVal = CardGameFramework.FaceValue.Nineteen
            cc.PlayValue = 1900
        ElseIf s = "Twenty" Then
            cc.FaceVal = CardGameFramework.FaceValue.Twenty
            cc.PlayValue = 2000
        ElseIf s = "TwentyOne" Then
            cc.FaceVal = CardGameFramework.FaceValue.TwentyOne
            cc.PlayValue = 2100
        End If
        ' Every rebuilt card is face up, which LoadCard needs to show the played card in ppby
        ' rather than a back.
        cc.IsCardUp = True


        Return cc
    End Function

    ''' <summary>
    ''' Deals cards to all players: 24 to each of the players and 6 to the dog.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DealNewGame()

        ' A fresh shuffled Deck is made for each hand, and this same instance is handed to every
        ' player as CurrentDeck.
        Dim d As New CardGameFramework.Deck
        Dim PlayerNum As Integer
        d.Shuffle()

        ' Every hand, the kitty included, is emptied before dealing, and trick points are zeroed
        ' so ShowMeld and Points start from nothing.
        _You.NewHand()
        _West.NewHand()
        _East.NewHand()
        _dog.NewHand()
        YTrickPoints = 0
        ETrickPoints = 0
        WTrickPoints = 0

        ' Deals round-robin, one card each to You, East and West for 24 rounds (72 cards), then
        ' six to the kitty, 78 cards in all. SortHand below requires these 24-card hands.
        For PlayerNum = 0 To 23

            _You.Hand.Cards.Add(d.Draw())
            _East.Hand.Cards.Add(d.Draw())
            _West.Hand.Cards.Add(d.Draw())

        Next PlayerNum

        SortHand(_You.Hand)
        SortHand(_East.Hand)
        SortHand(_West.Hand)

        _newHand = True
        ' The kitty is not sorted; it keeps draw order, which the dpbN numbers index into during
        ' the exchange.
        For c = 0 To 5
            _dog.Hand.Cards.Add(d.Draw())
        Next
        _You.CurrentDeck = d
        _West.CurrentDeck = d
        _East.CurrentDeck = d
        If My.Settings.UseSound = True Then
            ' PlaySync blocks the UI thread until the sound ends. The deal sound is made here,
            ' since click and result sounds replace splayer and sound may have been off before.
            splayer = New SoundPlayer("AfterVelcro-004.wav")
            splayer.PlaySync()
        End If


    End Sub

    ''' <summary>
    ''' clears the display field of all cards and moves the player's card images back to their starting positions.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearTable()
        ' Resets the hand layout: ppb24 goes to Left 245 and each lower number one card width (35)
        ' further right, ending with ppb1 at 1050, so Cards(0), first in sorted order, sits
        ' rightmost.
        Dim pic As Image

        For imgnbr = 0 To 23

            _playerCards(imgnbr).Source = Nothing
            _playerCards(imgnbr).Visibility = Windows.Visibility.Hidden

            ' Images are looked up by name here rather than through _playerCards, counting down
            ' from ppb24.
            pic = Me.FindName("ppb" + CStr(24 - imgnbr))
            pic.SetValue(Canvas.LeftProperty, CType((7 + imgnbr) * 35, Double))
        Next imgnbr

        For imgnbr = 0 To 5
            _dogCards(imgnbr).Source = Nothing
            _dogCards(imgnbr).Visibility = Windows.Visibility.Hidden
        Next imgnbr

        ppbw.Source = Nothing
        ppbw.Visibility = Windows.Visibility.Hidden


        ppbe.Source = Nothing
        ppbe.Visibility = Windows.Visibility.Hidden

        ppby.Source = Nothing
        ppby.Visibility = Windows.Visibility.Hidden

        ' Emptying waste restarts the 72-card count that marks the end of a hand.
        waste.Clear()

        LblScoring.Visibility = Windows.Visibility.Hidden
    End Sub


    ''' <summary>
    ''' sorts tarot cards
    ''' </summary>
    ''' <param name="aHand"></param>
    ''' <remarks></remarks>
    Public Sub SortHand(ByVal aHand As CardGameFramework.TarotHand)

        ' Sorts the first 24 cards in descending order of the key Suit value + PlayValue, using a
        ' plain bubble sort; the hand must hold at least 24 cards. Within one suit the order is by
        ' PlayValue alone, e.g. the King of Clubs (14) lands before the Ten of Clubs (10).
        Dim val(23) As Integer
        Dim tcard As CardGameFramework.Card
        Dim ival As Integer


        ' Keys are computed once and swapped along with the cards, so each comparison reads the
        ' array instead of recomputing.
        For x = 0 To 23
            val(x) = aHand.Cards(x).Suit + aHand.Cards(x).PlayValue
        Next x


        Dim o As Integer = 1
        ' 24 full passes exceed the 23 that a bubble sort of 24 items needs, so the order is
        ' always complete; equal keys are never swapped.
        While o <= 24
            Dim i As Integer = 1
            While i <= 23
                ' Swapping when the left key is smaller moves larger keys forward, which gives
                ' descending order.
                If val(i - 1) < val(i) Then
                    tcard = aHand.Cards(i - 1)
                    ival = val(i - 1)
                    aHand.Cards(i - 1) = aHand.Cards(i)
                    val(i - 1) = val(i)
                    aHand.Cards(i) = tcard
                    val(i) = ival
                End If
                i += 1
            End While
            o += 1
        End While

    End Sub
#End Region

    Private _game As New TarotGame
    Private _playerCards As Image()
    Private _dogCards As Image()
    Private _newHand As Boolean = False
    Private _newGame As Boolean
    Dim expired As Boolean = False
    ''' <summary>
    ''' False until the human plays in the current trick: PlayLoop clears it and ppb1_Click sets it.
    ''' While it is False, Continue stays hidden and ignores clicks.
    ''' </summary>
    Dim played As Boolean = False
    ''' <summary>
    ''' Seat that leads the current trick: "You", "West" or "East". Play after the leader always
    ''' follows You, East, West in a cycle, which Points uses to map a trick position back to a
    ''' seat.
    ''' </summary>
    Dim Leader As String

    ''' <summary>
    ''' Each sound creates a new SoundPlayer in this field, replacing the previous one.
    ''' </summary>
    Dim splayer As SoundPlayer
    ''' <summary>
    ''' Set when a hand ends with a game winner; the next Continue then clears the game scores and
    ''' shows WinningDisplay.
    ''' </summary>
    Dim win As Boolean = False

    Public Sub New()

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        LoadCardSkinImages()
        ' LoadCardSkinImages needs the named images that InitializeComponent creates, so the order
        ' of these calls matters.
        SetUpNewGame()
    End Sub

#Region "Exit Stuff"
    Private Sub btnEndGame_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEndGame.Click

        Close()
    End Sub


#End Region ' Exit Stuff

#Region "Window loading"

    ''' <summary>
    ''' Starts the window at a blank table: every score and meld label at "0", every card image
    ''' hidden, and the human as first dealer.
    ''' </summary>
    Private Sub wndPlay_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LEScore.Content = "0"
        LYScore.Content = "0"
        LWScore.Content = "0"

        LETotal.Content = "0"
        LYTotal.Content = "0"
        LWTotal.Content = "0"

        LEMeld.Content = "0"
        LYMeld.Content = "0"
        LWMeld.Content = "0"

        LESeq4.Content = "0"
        LYSeq4.Content = "0"
        LWSeq4.Content = "0"

        LESeq7.Content = "0"
        LYSeq7.Content = "0"
        LWSeq7.Content = "0"

        LESeq10.Content = "0"
        LYSeq10.Content = "0"
        LWSeq10.Content = "0"

        LETarotTrump.Content = "0"
        LYTarotTrump.Content = "0"
        LWTarotTrump.Content = "0"

        LEHiTrump.Content = "0"
        LYHiTrump.Content = "0"
        LWHiTrump.Content = "0"

        LELoTrump.Content = "0"
        LYLoTrump.Content = "0"
        LWLoTrump.Content = "0"

        Dim i As Integer
        For i = 1 To 24
            ImageVis("ppb", i, False)
        Next i
        For i = 1 To 6
            ImageVis("dpb", i, False)
        Next i

        _You.IsDealer = True

        btnContinue.Visibility = Windows.Visibility.Hidden
        btnExchange.Visibility = Windows.Visibility.Hidden
        LblScoring.Visibility = Windows.Visibility.Hidden

        PWest.Visibility = Windows.Visibility.Hidden
        PEast.Visibility = Windows.Visibility.Hidden
        PYou.Visibility = Windows.Visibility.Hidden

        ImageWin.Visibility = Windows.Visibility.Hidden
        TextBlockWin.Visibility = Windows.Visibility.Hidden
        ClearTable()

        ' FirstRun is turned off before the options window opens, so later loads skip it.
        If My.Settings.FirstRun Then
            My.Settings.FirstRun = False

            My.Windows.OptionsWindow.Show()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Finds an image by base name plus number, e.g. ("dpb", 3) finds dpb3. The name must exist in
    ''' the XAML; otherwise FindName returns Nothing and setting Visibility fails.
    ''' </summary>
    Private Sub ImageVis(ByVal base As String, ByVal t As Integer, ByVal state As Boolean)
        Dim pic As Image
        pic = Me.FindName(base + CStr(t))
        If state = True Then
            pic.Visibility = Windows.Visibility.Visible
        Else
            pic.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

#Region "Deal DogCardS flys out"

    ''' <summary>
    ''' First button: Deals a new game, and sets up the game in play.  Also sets the status of many of the controls to "game in play".
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDeal_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDeal.Click

        ' Starts a hand: clear the table, deal, lay out the cards and start the deal animation,
        ' then either wait for the human dealer's exchange or let the computer dealer take from
        ' the kitty and go straight to meld and play.
        Dim anim As Storyboard


        ' A game-over trump card left by WinningDisplay is hidden before the new deal.
        If TextBlockWin.Visibility = Windows.Visibility.Visible Then
            TextBlockWin.Visibility = Windows.Visibility.Hidden
            ImageWin.Visibility = Windows.Visibility.Hidden
        End If

        ClearTable()
        SetUpGameInPlay()

        DealNewGame()

        If LblScoring.Visibility = Windows.Visibility.Visible Then LblScoring.Visibility = Windows.Visibility.Hidden


        'Displays Player Cards in Player's Hand
        Dim ccount As Integer

        ' The kitty is face up only for a human dealer, who chooses from it; otherwise its backs
        ' are loaded.
        For ccount = 0 To 5
            If _You.IsDealer Then
                _dog.Hand.Cards(ccount).IsCardUp = True
            Else
                _dog.Hand.Cards(ccount).IsCardUp = False
            End If
            LoadCard(_dogCards(ccount), _dog.Hand.Cards(ccount))
            ' Opacity 1 marks each kitty card as unselected, the state that dpb1_Click tests.
            _dogCards(ccount).Opacity = 1
            _dogCards(ccount).ToolTip = _dog.Hand.Cards(ccount).ToString()
        Next ccount

        For ccount = 0 To 23
            LoadCard(_playerCards(ccount), _You.Hand.Cards(ccount))
            _playerCards(ccount).Visibility = Windows.Visibility.Visible
            _playerCards(ccount).ToolTip = _You.Hand.Cards(ccount).ToString()
            ' Opacity 1 marks every hand card as unselected, the state that ppb1_Click tests
            ' during the exchange.
            _playerCards(ccount).Opacity = 1

        Next ccount

        ' The storyboard is cloned so the Completed handler is attached to this copy only, rather
        ' than piling up on the shared resource with every deal.
        anim = CType(Me.FindResource("DealYou"), Storyboard).Clone()
        AddHandler anim.Completed, AddressOf s_Completed

        Dim i As Integer
        For i = 1 To 24
            ImageVis("ppb", i, True)
        Next i
        Me.BeginStoryboard(anim)

        ' The seat after the dealer leads the first trick in the You, East, West cycle: East after
        ' You, You after West, West after East.
        If _You.IsDealer Then
            Leader = "East"
            exchange = True
            Xin = 0
            Xout = 0
            ' ReDim without Preserve returns both index arrays to all zeros, the empty marker for
            ' the exchange.
            ReDim IndexIn(5), IndexOut(5)
            ' played is cleared so the play branch of ppb1_Click is ready once the exchange ends.
            played = False
            btnExchange.Content = "Exchange(0)"
            btnExchange.Visibility = Windows.Visibility.Visible
            waste.Clear()
        Else
            btnExchange.Visibility = Windows.Visibility.Hidden
            If _West.IsDealer Then
                ' A computer dealer's exchange runs before ShowMeld, so meld is counted on the
                ' hand after the kitty swap.
                ChooseFromKitty("West")
                Leader = "You"
                waste.Clear()
                ' exchange False sends hand clicks straight to the play branch; with West dealing
                ' the human leads, so PlayLoop just waits for a click.
                exchange = False
                ShowMeld()
                PlayLoop()

            End If
            If _East.IsDealer Then

                ChooseFromKitty("East")
                Leader = "West"
                waste.Clear()
                exchange = False
                ShowMeld()
                ' With East dealing, West leads, and PlayLoop plays West's card before prompting
                ' the human.
                PlayLoop()

            End If
        End If


    End Sub

    ''' <summary>
    ''' The kitty images fly in only after the hand's deal animation has ended, and only for a human
    ''' dealer.
    ''' </summary>
    Private Sub s_Completed(ByVal sender As Object, ByVal e As System.EventArgs)
        If _You.IsDealer Then
            Dim anim As Storyboard = Me.FindResource("DealDog")

            Dim i As Integer
            For i = 1 To 6
                ImageVis("dpb", i, True)
            Next i
            Me.BeginStoryboard(anim)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Selects or deselects a kitty card for the exchange
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dpb1_Click(ByVal sender As Image, ByVal e As EventArgs) Handles dpb1.MouseDown,
                                                                             dpb2.MouseDown,
                                                                             dpb3.MouseDown,
                                                                             dpb4.MouseDown,
                                                                             dpb5.MouseDown,
                                                                             dpb6.MouseDown

        ' Selection state is kept in Opacity: 1 means unselected and 0.98 selected, so the card
        ' barely changes look while it slides to Top 190; a second click slides it back to 210.
        Dim k As New DoubleAnimation()
        k.To = 190
        k.Duration = TimeSpan.FromSeconds(0.1)


        If sender.Opacity = 1 And Xin < 6 Then
            ' Do something if the Opacity is equal to 1
            sender.Opacity = 0.98
            sender.BeginAnimation(Canvas.TopProperty, k)
            Xin = Xin + 1


            ' The last character of the name is the kitty number 1 to 6, stored as an integer;
            ' e.g. dpb4 records 4.
            IndexIn(Xin - 1) = Right(sender.Name, 1)

        Else
            ' Do something if the Opacity is not equal to 1
            sender.Opacity = 1
            k.To = 210
            sender.BeginAnimation(Canvas.TopProperty, k)
            ' The count is lowered first, so IndexIn(Xin) is then the last filled slot. Example:
            ' slots 2, 5, 1 with Xin 3; clicking dpb2 makes Xin 2, slot 0 takes IndexIn(2) = 1 and
            ' slot 2 is zeroed, leaving 1, 5.
            Xin = Xin - 1
            ' Frees this card's own slot: the last chosen card moves into it.
            IndexIn(Array.IndexOf(IndexIn, CInt(Right(sender.Name, 1)))) = IndexIn(Xin)
            IndexIn(Xin) = 0
        End If
        ' Exchange is offered only when equal numbers of kitty and hand cards are chosen, zero
        ' included; e.g. two of each shows "Exchange(2)".
        If Xin = Xout Then
            btnExchange.Content = "Exchange(" + CStr(Xin) + ")"
            btnExchange.Visibility = Windows.Visibility.Visible
        Else
            btnExchange.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    ''' <summary>
    '''  Moves Player's Cards around/
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ppb1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ppb1.MouseDown,
                                                                                 ppb2.MouseDown,
                                                                                 ppb3.MouseDown,
                                                                                 ppb4.MouseDown,
                                                                                 ppb5.MouseDown,
                                                                                 ppb6.MouseDown,
                                                                                 ppb7.MouseDown,
                                                                                 ppb8.MouseDown,
                                                                                 ppb9.MouseDown,
                                                                                 ppb10.MouseDown,
                                                                                 ppb11.MouseDown,
                                                                                 ppb12.MouseDown,
                                                                                 ppb13.MouseDown,
                                                                                 ppb14.MouseDown,
                                                                                 ppb15.MouseDown,
                                                                                 ppb16.MouseDown,
                                                                                 ppb17.MouseDown,
                                                                                 ppb18.MouseDown,
                                                                                 ppb19.MouseDown,
                                                                                 ppb20.MouseDown,
                                                                                 ppb21.MouseDown,
                                                                                 ppb22.MouseDown,
                                                                                 ppb23.MouseDown,
                                                                                 ppb24.MouseDown
        ' Handles a click on any hand card. During the exchange it toggles selection as the kitty
        ' handler does; otherwise it plays the card if the human has not yet played in this trick
        ' and ValidCard allows it.
        Dim img As Image = CType(sender, Image)
        Dim anim As Storyboard
        Dim ind As Integer

        If exchange = True Then

            Dim k As New DoubleAnimation()
            k.To = 400
            k.Duration = TimeSpan.FromSeconds(0.1)


            ' Chosen hand cards rise to Top 400 and drop back to 420. Mid from the fourth
            ' character gives the image number, e.g. ppb17 gives 17, which is hand position 16
            ' plus one.
            If img.Opacity = 1 And Xout < 6 Then
                ' Do something if the Opacity is equal to 1
                img.Opacity = 0.98
                img.BeginAnimation(Canvas.TopProperty, k)
                Xout = Xout + 1
                IndexOut(Xout - 1) = Mid(sender.Name, 4)
            ElseIf img.Opacity <> 1 Then
                ' Taking a chosen card back. A seventh unchosen card comes to neither branch.
                img.Opacity = 1
                k.To = 420
                img.BeginAnimation(Canvas.TopProperty, k)
                ' As with the kitty, the count drops first so IndexOut(Xout) is the last filled
                ' slot, the one moved into the freed place.
                Xout = Xout - 1
                ' Frees this card's own slot: the last chosen card moves into it.
                IndexOut(Array.IndexOf(IndexOut, CInt(Mid(img.Name, 4)))) = IndexOut(Xout)
                IndexOut(Xout) = 0

            End If
            If Xin = Xout Then
                btnExchange.Content = "Exchange(" + CStr(Xin) + ")"
                btnExchange.Visibility = Windows.Visibility.Visible
            Else
                btnExchange.Visibility = Windows.Visibility.Hidden
            End If
        Else
            ' The card is rebuilt from the image tag, so what is played is exactly what LoadCard
            ' wrote into that tag.
            If played = False And ValidCard(CfromTag(img.Tag)) Then
                PlayerNameLabel.Content = "You"
                ' A second CfromTag call gives the card object that enters the trick and is drawn
                ' in ppby.
                Dim card As CardGameFramework.Card = CfromTag(img.Tag)
                LoadCard(ppby, card)

                Dim wimg As Image
                Dim lft As Double

                ' Cloned so sy_Completed is attached to this copy only.
                anim = CType(Me.FindResource("PlayYou"), Storyboard).Clone()
                AddHandler anim.Completed, AddressOf sy_Completed

                ' The hand card is found by ToString equality with the rebuilt card and removed;
                ' ind starts at 0 and the last match wins.
                trick.Add(card)

                Dim x As Integer
                For x = 0 To _You.Hand.NumCards - 1
                    If _You.Hand.Cards(x).ToString = card.ToString Then
                        ind = x
                    End If
                Next

                _You.Hand.Cards.RemoveAt(ind)
                img.ToolTip = ""

                img.Visibility = Windows.Visibility.Hidden
                ppby.Visibility = Windows.Visibility.Visible

                Me.BeginStoryboard(anim)

                ' Re-centres the remaining cards: the row of NumCards cards, 35 apart, starts at
                ' 409 minus half its span. Example: with 23 cards left, 409 - 22*35/2 = 24, so the
                ' visible images from ppb24 down take 24, 59, 94 and so on.
                lft = 409 - ((_You.Hand.NumCards - 1) * 35) / 2


                ' Walks from ppb24 down to keep ClearTable's order, first-sorted card on the
                ' right; the clicked image is already hidden and is skipped.
                For imgnbr = 24 To 1 Step -1
                    Dim k As New DoubleAnimation()
                    k.Duration = TimeSpan.FromSeconds(0.25)

                    wimg = Me.FindName("ppb" + CStr(imgnbr))
                    If wimg.Visibility = Windows.Visibility.Visible Then

                        Dim szl As Double = CType(wimg.GetValue(Canvas.LeftProperty), Double)

                        k.To = lft
                        wimg.BeginAnimation(Canvas.LeftProperty, k)
                        lft += 35

                    End If
                Next

                ' played is set before the computer players move, so the Continue shown when their
                ' animations end is not hidden again by btnContinue_IsVisibleChanged.
                played = True
                ' Finishes the trick for the seats after the human: after a You lead, East then
                ' West; after a West lead, only East. After an East lead both have already played,
                ' and sy_Completed shows Continue.
                If Leader = "You" Then
                    PlaySecond("East")
                    PlayThird("West")
                ElseIf Leader = "West" Then
                    PlayThird("East")
                End If
            End If
        End If

    End Sub

#Region "Card Playing"
    ''' <summary>
    ''' determines the validity of a card you are playing
    ''' </summary>
    ''' <param name="vc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidCard(ByVal vc As CardGameFramework.Card) As Boolean
        ' Checks follow-suit rules for the human's card against the trick so far. The Fool is
        ' always allowed and any card may lead; otherwise the led suit must be followed and beaten
        ' where possible, and a hand void in the led suit must trump. Any case no rule accepts
        ' returns False.
        Dim Found As Boolean = False

        If vc.FaceVal = CardGameFramework.FaceValue.Fool Then
            Found = True
            Return Found

        End If
        If trick.Count = 0 Then
            Found = True
            Return Found

        ElseIf trick.Count = 1 Then
            If vc.FaceVal = CardGameFramework.FaceValue.Fool Then
                Found = True
                Return Found
            End If
            If trick(0).FaceVal = CardGameFramework.FaceValue.Fool Then
                Found = True
                Return Found
            End If
            ' Following suit: a higher card always passes, and a lower one passes only if the hand
            ' holds nothing of that suit above the lead. Example: Nine of Clubs led (9) while
            ' holding the Jack (11): the Jack passes, the Four of Clubs does not.
            If vc.Suit = trick(0).Suit Then
                If vc.PlayValue > trick(0).PlayValue Then
                    Found = True
                    Return Found
                Else
                    Dim BetterCard = False
                    For x = 0 To _You.Hand.NumCards - 1
                        If _You.Hand.Cards(x).Suit = trick(0).Suit And _You.Hand.Cards(x).PlayValue > trick(0).PlayValue Then
                            BetterCard = True
                        End If
                    Next
                    If BetterCard = False Then
                        Found = True
                        Return Found
                    End If
                End If
            End If

            ' An off-suit card passes only when the hand is void in the led suit, and then it must
            ' be a trump, unless the hand has no trumps either.
            If Not _You.Hand.ContainsSuit(trick(0).Suit) _
                    And vc.Suit = CardGameFramework.Suit.Trumps Then Found = True : Return Found

            If Not _You.Hand.ContainsSuit(trick(0).Suit) _
                        And Not _You.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) _
                                Then Found = True : Return Found
        ElseIf trick.Count = 2 Then
            If vc.FaceVal = CardGameFramework.FaceValue.Fool Then
                Found = True
                Return Found
            End If
            ' When the Fool led, the second card sets the suit to follow.
            Dim ss = trick(0).Suit
            If trick(0).FaceVal = CardGameFramework.FaceValue.Fool Then ss = trick(1).Suit
            If _You.Hand.ContainsSuit(ss) Then

                ' vpv is the best card of the led suit on the table: the lead, unless the second
                ' card is of its suit and higher.
                Dim vpv As Integer = trick(0).PlayValue

                If trick(0).FaceVal = CardGameFramework.FaceValue.Fool Then
                    vpv = trick(1).PlayValue
                ElseIf trick(0).Suit = trick(1).Suit And trick(0).PlayValue > trick(1).PlayValue Then
                    vpv = trick(0).PlayValue
                ElseIf trick(0).Suit = trick(1).Suit And trick(1).PlayValue > trick(0).PlayValue Then
                    vpv = trick(1).PlayValue
                End If

                ' Holding the led suit, the card must be of that suit, and must beat vpv unless
                ' the second player trumped or no card in hand can beat it. Example: Ten of Clubs
                ' led (10) and East trumps; holding the Four and Jack of Clubs, either is
                ' accepted.
                If vc.PlayValue > vpv And vc.Suit = ss Then Found = True

                If ss <> CardGameFramework.Suit.Trumps And trick(1).Suit = CardGameFramework.Suit.Trumps Then
                    If vc.Suit = ss Then Found = True
                End If

                Dim tt As Boolean = False
                For x = 0 To _You.Hand.NumCards - 1
                    If _You.Hand.Cards(x).Suit = ss And _You.Hand.Cards(x).PlayValue > vpv Then tt = True
                Next
                If tt = False And vc.Suit = ss Then Found = True

                Return Found
            End If

            ' Void in the led suit: if the second card is not a trump, any trump passes; if it is,
            ' the trump must beat it unless no trump in hand can. With no trumps at all, any card
            ' passes.
            If _You.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) Then

                If trick(1).Suit <> CardGameFramework.Suit.Trumps Then
                    If vc.Suit = CardGameFramework.Suit.Trumps Then
                        Found = True
                        Return Found

                    End If
                Else

                    If vc.Suit = CardGameFramework.Suit.Trumps And vc.PlayValue _
                                            > trick(1).PlayValue Then
                        Found = True
                        Return Found

                    End If
                    Dim tt As Boolean = False
                    For x = 0 To _You.Hand.NumCards - 1
                        If _You.Hand.Cards(x).Suit = CardGameFramework.Suit.Trumps And _You.Hand.Cards(x).PlayValue _
                                                > trick(1).PlayValue Then
                            tt = True

                        End If
                    Next
                    If tt = False And vc.Suit = CardGameFramework.Suit.Trumps Then
                        Found = True
                        Return Found
                    End If

                    If Not _You.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) _
                          And Not _You.Hand.ContainsSuit(ss) Then
                        Found = True : Return Found
                    End If
                End If
            Else
                Found = True
                Return Found
            End If
        End If

        ' Reached when no rule above accepted the card, and for a trick that already holds three
        ' cards.
        Return Found
    End Function

#End Region ' Card playing
#Region "Exchange"
    ''' <summary>
    ''' exchange button in player hand
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExchangeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExchange.Click

        ' Commits the human dealer's exchange: swaps the chosen pairs, re-sorts and redraws the
        ' hand, hides the kitty, then moves to meld and play with East leading.
        Dim k As New DoubleAnimation()
        k.To = 420
        k.Duration = TimeSpan.FromSeconds(0.05)
        ' exchange turns off first, so further hand clicks play cards rather than select them.
        exchange = False
        ' The human dealt, so East, next in the cycle, leads the first trick.
        Leader = "East"
        Dim card As CardGameFramework.Card

        If My.Settings.UseSound = True Then
            splayer = New SoundPlayer("click.wav")
            splayer.Play()
        End If

        For x = 0 To 5


            ' Slot x pairs the x-th chosen kitty card with the x-th chosen hand card; both numbers
            ' are 1-based, hence the -1. Example: IndexIn(0) = 3 and IndexOut(0) = 17 swap kitty
            ' card 2 with hand card 16. All swaps must finish before SortHand reorders the hand,
            ' since IndexOut refers to the displayed order.
            If IndexIn(x) <> 0 And IndexOut(x) <> 0 Then

                card = _dog.Hand.Cards(IndexIn(x) - 1)
                _dog.Hand.Cards(IndexIn(x) - 1) = _You.Hand.Cards(IndexOut(x) - 1)
                _You.Hand.Cards(IndexOut(x) - 1) = card

            End If
        Next x
        SortHand(_You.Hand)

        For x = 0 To 23
            ' Only chosen cards (Opacity 0.98) drop back to 420 and are marked unselected; every
            ' image is then reloaded from the re-sorted hand.
            If _playerCards(x).Opacity = 0.98 Then
                _playerCards(x).Opacity = 1
                _playerCards(x).BeginAnimation(Canvas.TopProperty, k)
            End If
            LoadCard(_playerCards(x), _You.Hand.Cards(x))
            _playerCards(x).Visibility = Windows.Visibility.Visible
            _playerCards(x).ToolTip = _You.Hand.Cards(x).ToString()


        Next x

        ' The kitty is hidden once the swap is done; it plays no further part in the hand.
        For x = 1 To 6
            ImageVis("dpb", x, False)
        Next

        btnExchange.Visibility = Windows.Visibility.Hidden

        PlayerNameLabel.Content = "You"
        Label17.Visibility = Windows.Visibility.Visible
        Label18.Visibility = Windows.Visibility.Visible
        ShowMeld()
        PlayLoop()


    End Sub
#End Region

#Region "MeldShow"
    ''' <summary>
    ''' Computes each hand's meld parts, writes them and their sum to the labels, sets every total
    ''' and floats a marker over any seat with a positive amount. Points later reads the meld labels
    ''' back with CInt, so they hold the meld for the whole hand.
    ''' </summary>
    Private Sub ShowMeld()
        Dim vanim As Storyboard = Me.FindResource("PYouShow")

        Dim eanim As Storyboard = Me.FindResource("PEastShow")

        Dim wanim As Storyboard = Me.FindResource("PWestShow")

        ' GetMeld is passed the hand itself and fills LoTrump, HiTrump, Seq4, Seq7, Seq10 and
        ' TarotTrump, whose sum is the meld shown.
        _You.Hand.GetMeld(_You.Hand)
        LYLoTrump.Content = _You.Hand.LoTrump.ToString
        LYHiTrump.Content = _You.Hand.HiTrump.ToString
        LYSeq4.Content = _You.Hand.Seq4.ToString
        LYSeq7.Content = _You.Hand.Seq7.ToString
        LYSeq10.Content = _You.Hand.Seq10.ToString
        LYTarotTrump.Content = _You.Hand.TarotTrump.ToString
        LYMeld.Content = CStr(_You.Hand.LoTrump + _You.Hand.HiTrump + _You.Hand.TarotTrump + _You.Hand.Seq4 + _You.Hand.Seq7 + _You.Hand.Seq10)
        _West.Hand.GetMeld(_West.Hand)
        LWLoTrump.Content = _West.Hand.LoTrump.ToString
        LWHiTrump.Content = _West.Hand.HiTrump.ToString
        LWSeq4.Content = _West.Hand.Seq4.ToString
        LWSeq7.Content = _West.Hand.Seq7.ToString
        LWSeq10.Content = _West.Hand.Seq10.ToString
        LWTarotTrump.Content = _West.Hand.TarotTrump.ToString
        LWMeld.Content = CStr(_West.Hand.LoTrump + _West.Hand.HiTrump + _West.Hand.TarotTrump + _West.Hand.Seq4 + _West.Hand.Seq7 + _West.Hand.Seq10)

        _East.Hand.GetMeld(_East.Hand)
        LELoTrump.Content = _East.Hand.LoTrump.ToString
        LEHiTrump.Content = _East.Hand.HiTrump.ToString
        LESeq4.Content = _East.Hand.Seq4.ToString
        LESeq7.Content = _East.Hand.Seq7.ToString
        LESeq10.Content = _East.Hand.Seq10.ToString
        LETarotTrump.Content = _East.Hand.TarotTrump.ToString
        LEMeld.Content = CStr(_East.Hand.LoTrump + _East.Hand.HiTrump + _East.Hand.TarotTrump + _East.Hand.Seq4 + _East.Hand.Seq7 + _East.Hand.Seq10)

        ' The dealer's total adds its trick points, which DealNewGame has zeroed before every call
        ' here; the other totals are just their meld.
        If _You.IsDealer Then
            LYTotal.Content = CStr(YTrickPoints + CInt(LYMeld.Content))
            LETotal.Content = LEMeld.Content
            LWTotal.Content = LWMeld.Content

            ' Markers appear only for positive amounts; a meld of 0 shows nothing.
            If YTrickPoints + CInt(LYMeld.Content) > 0 Then
                PYou.Content = CStr(YTrickPoints + CInt(LYMeld.Content))
                PYou.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(vanim)
            End If
            If CInt(LEMeld.Content) > 0 Then

                PEast.Content = LEMeld.Content
                PEast.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(eanim)
            End If
            If CInt(LWMeld.Content) > 0 Then
                PWest.Content = LWMeld.Content
                PWest.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(wanim)
            End If
        ElseIf _East.IsDealer Then
            LETotal.Content = CStr(ETrickPoints + CInt(LEMeld.Content))
            LYTotal.Content = LYMeld.Content
            LWTotal.Content = LWMeld.Content
            If ETrickPoints + CInt(LEMeld.Content) > 0 Then
                PEast.Content = CStr(ETrickPoints + CInt(LEMeld.Content))
                PEast.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(eanim)
            End If
            If CInt(LYMeld.Content) > 0 Then
                PYou.Content = LYMeld.Content
                PYou.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(vanim)
            End If
            If CInt(LWMeld.Content) > 0 Then
                PWest.Content = LWMeld.Content
                PWest.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(wanim)
            End If

        ElseIf _West.IsDealer Then
            LWTotal.Content = CStr(WTrickPoints + CInt(LWMeld.Content))
            LETotal.Content = LEMeld.Content
            LYTotal.Content = LYMeld.Content
            If WTrickPoints + CInt(LWMeld.Content) > 0 Then
                PWest.Content = CStr(WTrickPoints + CInt(LWMeld.Content))
                PWest.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(wanim)
            End If
            If CInt(LEMeld.Content) > 0 Then
                PEast.Content = LEMeld.Content
                PEast.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(eanim)
            End If
            If CInt(LYMeld.Content) > 0 Then
                PYou.Content = LYMeld.Content
                PYou.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(vanim)
            End If

        End If

    End Sub
#End Region 'show Meld
#Region "Points"
    ''' <summary>
    ''' Scores a finished three-card trick: counts its points, finds the winning position, credits
    ''' that seat and updates the status line, then makes the winner the next leader and moves the
    ''' cards to waste. Lead names the seat of trick(0).
    ''' </summary>
    Private Sub Points(ByVal Lead As String)
        ' A trick is worth 1, plus 4 for the 21 or the Ace of trumps, 1 for any other trump, and
        ' 4, 3, 2, 1 for King, Queen, Knight, Jack; a card of suit Fool adds nothing. Example:
        ' King of Spades, Two of Spades and the 21 of trumps give 1 + 4 + 0 + 4 = 9.
        Dim Addpoints As Integer = 1
        Dim Wp As String = ""
        For x = 0 To 2
            If trick(x).Suit = CardGameFramework.Suit.Trumps Then
                Select Case trick(x).FaceVal
                    Case CardGameFramework.FaceValue.TwentyOne
                        Addpoints = Addpoints + 4
                    Case CardGameFramework.FaceValue.Ace
                        Addpoints = Addpoints + 4
                    Case Else
                        Addpoints = Addpoints + 1
                End Select

            End If
            If trick(x).FaceVal = CardGameFramework.FaceValue.King Then Addpoints = Addpoints + 4
            If trick(x).FaceVal = CardGameFramework.FaceValue.Queen Then Addpoints = Addpoints + 3
            If trick(x).FaceVal = CardGameFramework.FaceValue.Knight Then Addpoints = Addpoints + 2
            If trick(x).FaceVal = CardGameFramework.FaceValue.Jack Then Addpoints = Addpoints + 1
        Next

        Dim w As CardGameFramework.Suit

        ' The led suit is the lead's, or the second card's when the Fool led.
        If trick(0).FaceVal <> CardGameFramework.FaceValue.Fool Then
            w = trick(0).Suit
        Else
            w = trick(1).Suit
        End If

        Dim trickHigh As Integer = 0
        Dim trumpHigh As Integer = 0
        Dim winner As Integer

        ' The highest card of the led suit wins, unless the led suit is not trumps and a trump was
        ' played; then the highest trump wins.
        For x = 0 To 2
            If trick(x).Suit = w And trick(x).PlayValue > trickHigh Then
                trickHigh = trick(x).PlayValue
                winner = x
            End If
        Next

        For x = 0 To 2
            If w <> CardGameFramework.Suit.Trumps Then
                If trick(x).Suit = CardGameFramework.Suit.Trumps Then
                    If trick(x).PlayValue > trumpHigh Then
                        trumpHigh = trick(x).PlayValue
                        winner = x
                    End If
                End If
            End If
        Next

        ' The same storyboards as in ShowMeld float the trick's value over the winner.
        Dim vanim As Storyboard = Me.FindResource("PYouShow")

        Dim eanim As Storyboard = Me.FindResource("PEastShow")

        Dim wanim As Storyboard = Me.FindResource("PWestShow")

        ' Positions map to seats in the fixed cycle You, East, West starting from the leader; e.g.
        ' with West leading, position 1 is You and position 2 is East.
        Select Case winner
            Case 0
                Wp = Leader
            Case 1
                If Lead = "You" Then Wp = "East"
                If Lead = "West" Then Wp = "You"
                If Lead = "East" Then Wp = "West"
            Case 2
                If Lead = "You" Then Wp = "West"
                If Lead = "West" Then Wp = "East"
                If Lead = "East" Then Wp = "You"
        End Select
        Select Case Wp
            Case "You"
                YTrickPoints = YTrickPoints + Addpoints
                PYou.Content = CStr(Addpoints)
                PYou.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(vanim)
                ' The total is rebuilt from trick points plus the meld label rather than added
                ' onto the old total.
                LYTotal.Content = CType(YTrickPoints + CType(LYMeld.Content, Integer), String)
            Case "East"
                ETrickPoints = ETrickPoints + Addpoints
                PEast.Content = CStr(Addpoints)
                PEast.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(eanim)
                LETotal.Content = CType(ETrickPoints + CType(LEMeld.Content, Integer), String)
            Case "West"
                WTrickPoints = WTrickPoints + Addpoints
                PWest.Content = CStr(Addpoints)
                PWest.Visibility = Windows.Visibility.Visible
                Me.BeginStoryboard(wanim)
                LWTotal.Content = CType(WTrickPoints + CType(LWMeld.Content, Integer), String)
        End Select
        ' Totals are read back from the labels that ShowMeld and the lines above keep current.
        Dim TotYou As Integer = CType(LYTotal.Content, Integer)
        Dim TotEast As Integer = CType(LETotal.Content, Integer)
        Dim TotWest As Integer = CType(LWTotal.Content, Integer)
        Dim pt As Integer = 0
        Dim cp As String = ""
        ' The status shows the seat leading on total and its margin over the next best; You takes
        ' ties, while East and West need a strict lead. Example: You 12, East 9, West 4 gives "You
        ' +3".
        If TotYou >= TotEast And TotYou >= TotWest Then
            cp = "You +"
            If TotEast >= TotWest Then
                pt = TotYou - TotEast
            Else
                pt = TotYou - TotWest
            End If
        End If
        If TotEast > TotYou And TotEast > TotWest Then
            cp = "East +"
            If TotYou > TotWest Then
                pt = TotEast - TotYou
            Else
                pt = TotEast - TotWest
            End If
        End If
        If TotWest > TotYou And TotWest > TotEast Then
            cp = "West +"
            If TotYou > TotEast Then
                pt = TotWest - TotYou
            Else
                pt = TotWest - TotEast
            End If
        End If

        TextStatus.Text = cp + CType(pt, String)

        ' The trick winner leads the next trick.
        Leader = Wp


        ' waste keeps play order, three cards per trick, and the trick is emptied only after its
        ' cards are copied.
        waste.Add(trick(0))
        waste.Add(trick(1))
        waste.Add(trick(2))

        trick.Clear()

    End Sub
#End Region 'Points scored

#Region "Continue"


    ''' <summary>
    ''' One click advances the game by one step, chosen by state: after a game-over result it resets
    ''' the game scores and shows WinningDisplay; after a hand result it rotates the deal and
    ''' re-enables Deal; otherwise it scores the trick on the table and either starts the next trick
    ''' or, at 72 wasted cards, ends the hand.
    ''' </summary>
    Private Sub Btn_Continue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnContinue.Click
        ' Clicks before the human has played in the trick do nothing.
        If played = False Then Exit Sub

        If My.Settings.UseSound = True Then
            splayer = New SoundPlayer("click.wav")
            splayer.Play()
        End If

        ' win set at the end of the previous hand means the game-over message was shown, so this
        ' click starts a fresh game score.
        If win = True Then
            win = False

            LYScore.Content = "0"
            LEScore.Content = "0"
            LWScore.Content = "0"

            TextStatus.Text = ""


            WinningDisplay()
        End If

        ' LblScoring visible means a hand result is on screen, so this click only moves to the
        ' next deal and returns before any trick is scored.
        If LblScoring.Visibility = Windows.Visibility.Visible Then
            PlayerNameLabel.Content = "You"

            PlayNextHand()
            btnDeal.IsEnabled = True
            btnDeal.Visibility = Windows.Visibility.Visible
            btnContinue.Visibility = Windows.Visibility.Hidden
            LblScoring.Visibility = Windows.Visibility.Hidden
            Exit Sub
        Else

            ' The three trick images are hidden before scoring; Points then floats the trick's
            ' value over its winner.
            ppby.Visibility = Windows.Visibility.Hidden
            ppbw.Visibility = Windows.Visibility.Hidden
            ppbe.SetCurrentValue(UIElement.VisibilityProperty, Windows.Visibility.Hidden)


            btnContinue.Visibility = Windows.Visibility.Hidden

            If LblScoring.Visibility = Windows.Visibility.Hidden Then
                Points(Leader)
            End If
        End If

        Dim EastScore As Integer
        Dim WestScore As Integer
        Dim YouScore As Integer = CType(LYTotal.Content, Integer)
        WestScore = CType(LWTotal.Content, Integer)
        EastScore = CType(LETotal.Content, Integer)
        Dim higher As Integer = 0
        Dim lower As Integer = 0
        Dim winner As String = ""

        ' 72 cards in waste means all 24 tricks are done; the totals read just above already
        ' include the last trick.
        If waste.Count = 72 Then

            ' The table is cleared and new hands are dealt at once; the totals used below were
            ' read from the labels beforehand.
            ClearTable()

            DealNewGame()

            ' The hand winner has the highest total; each check overwrites winner, so ties go to
            ' East, then West, then You. The hand is worth the winner's total minus the next best.
            ' Example: You 30, West 22, East 25 gives "You win (30 - 25) = 5 points!".
            If YouScore >= WestScore And YouScore >= EastScore Then
                winner = "You"
                higher = YouScore
                If WestScore >= EastScore Then
                    lower = WestScore
                Else
                    lower = EastScore
                End If
            End If
            If WestScore >= YouScore And WestScore >= EastScore Then
                winner = "West"
                higher = WestScore
                If YouScore >= EastScore Then
                    lower = YouScore
                Else
                    lower = EastScore
                End If
            End If
            If EastScore >= WestScore And EastScore >= YouScore Then
                winner = "East"
                higher = EastScore
                If YouScore >= WestScore Then
                    lower = YouScore
                Else
                    lower = WestScore
                End If
            End If
            If winner = "You" Then
                LblScoring.Content = winner + " win (" + CStr(higher) + " - " + CStr(lower) + ") = " + CStr(higher - lower) + " points!"
            Else
                LblScoring.Content = winner + " wins (" + CStr(higher) + " - " + CStr(lower) + ") = " + CStr(higher - lower) + " points!"
            End If
            LblScoring.Visibility = Windows.Visibility.Visible
            If My.Settings.UseSound = True Then
                splayer = New SoundPlayer("Bingwav.wav")
                splayer.Play()
            End If

            TextStatus.Text = ""
            Dim gOver As String = ""
            Select Case winner
                Case "East"
                    ' The margin is added to the winner's running game score, and reaching
                    ' Points2Win ends the game.
                    LEScore.Content = CStr(CType(LEScore.Content, Integer) + higher - lower)
                    If CType(LEScore.Content, Integer) >= My.Settings.Points2Win Then gOver = "East is"
                Case "West"
                    LWScore.Content = CStr(CType(LWScore.Content, Integer) + higher - lower)
                    If CType(LWScore.Content, Integer) >= My.Settings.Points2Win Then gOver = "West is"
                Case "You"
                    LYScore.Content = CStr(CType(LYScore.Content, Integer) + higher - lower)
                    If CType(LYScore.Content, Integer) >= My.Settings.Points2Win Then gOver = "You are"
            End Select

            _newHand = True

            ' Game over: the result label is replaced by the game winner, and win makes the next
            ' Continue reset the scores and show WinningDisplay.
            If gOver <> "" Then
                If My.Settings.UseSound = True Then
                    splayer = New SoundPlayer("sparclewav.wav")
                    splayer.Play()
                End If
                LblScoring.Content = "Game Over! " + gOver + " the winner."
                LblScoring.Visibility = Windows.Visibility.Visible
                win = True
            End If
            ' Continue stays visible so the next click moves on, to the next deal or to the game
            ' reset.
            btnContinue.Visibility = Windows.Visibility.Visible

        Else
            ' The hand goes on: the next trick starts with the leader that Points just set.
            PlayLoop()
        End If

    End Sub

#End Region ' The button which must be pressed then determines the winner of the last hand and clears all necessary collections and info which needs to be cleared before continuing on.

#Region "PlayLoop"
    ''' <summary>
    ''' The playloop: the leader plays first, then the second and third players play their cards.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PlayLoop()

        ' Clearing played keeps Continue hidden through btnContinue_IsVisibleChanged until the
        ' human plays. Seats before the human in the You, East, West cycle play now, then the
        ' human is prompted.
        played = False

        Select Case Leader

            Case "You"
                Label18.Content = "West"
                Label17.Content = "East"

                PlayerNameLabel.Content = "You - Click a card to play"
            ' West leads and then waits for the human; East plays third after the human's click in
            ' ppb1_Click.
            Case "West"
                PlayerNameLabel.Content = "You"
                Label18.Content = "West - Leading"
                Label17.Content = "East"
                PlayFirst("West")
                PlayerNameLabel.Content = "You - Click a card to play"

            ' East leads and West plays second, so the human plays last.
            Case "East"

                Label17.Content = "East - Leading"
                Label18.Content = "West"
                PlayerNameLabel.Content = "You"

                PlayFirst("East")
                PlaySecond("West")
                PlayerNameLabel.Content = "You - Click a card to play"

        End Select
    End Sub
#End Region

#Region "PlayFirst"
    ''' <summary>
    ''' A computer player leads a card
    ''' </summary>
    ''' <param name="who"></param>
    ''' <remarks></remarks>
    Private Sub PlayFirst(ByVal who As String)

        ' A computer leader picks its lead. Holding all four plain suits, it tries the top card of
        ' its shortest suit when no unplayed card of that suit ranks above it; else it leads its
        ' highest card if it holds more trumps than remain elsewhere; else the top of its longest
        ' suit. With any plain suit void, it leads its last card in hand order.
        Dim index As Integer = -1
        Dim p As New Player
        Dim ClubC, SpadeC, HeartC, DiamondC, tc As Integer

        If who = "West" Then p = _West
        If who = "East" Then p = _East

        ' These counts of each plain suit and of trumps in the hand drive every choice below.
        ClubC = p.Hand.CountSuit(CardGameFramework.Suit.Clubs)
        SpadeC = p.Hand.CountSuit(CardGameFramework.Suit.Spades)
        HeartC = p.Hand.CountSuit(CardGameFramework.Suit.Hearts)
        DiamondC = p.Hand.CountSuit(CardGameFramework.Suit.Diamonds)
        tc = p.Hand.CountSuit(CardGameFramework.Suit.Trumps)
        Dim n As Integer
        Dim vface As CardGameFramework.FaceValue
        Dim Ssuit As CardGameFramework.Suit

        ' Longest plain suit; later lines overwrite earlier ones, so ties go to Diamonds, then
        ' Hearts, Spades and Clubs.
        If ClubC >= SpadeC And ClubC >= HeartC And ClubC >= DiamondC Then Ssuit = CardGameFramework.Suit.Clubs
        If SpadeC >= ClubC And SpadeC >= HeartC And SpadeC >= DiamondC Then Ssuit = CardGameFramework.Suit.Spades
        If HeartC >= ClubC And HeartC >= SpadeC And HeartC >= DiamondC Then Ssuit = CardGameFramework.Suit.Hearts
        If DiamondC >= ClubC And DiamondC >= SpadeC And DiamondC >= HeartC Then Ssuit = CardGameFramework.Suit.Diamonds

        Dim lsuit As CardGameFramework.Suit

        ' Shortest non-empty plain suit, with the same tie order.
        If ClubC <= SpadeC And ClubC <= HeartC And ClubC <= DiamondC And ClubC <> 0 Then lsuit = CardGameFramework.Suit.Clubs
        If SpadeC <= ClubC And SpadeC <= HeartC And SpadeC <= DiamondC And SpadeC <> 0 Then lsuit = CardGameFramework.Suit.Spades
        If HeartC <= ClubC And HeartC <= SpadeC And HeartC <= DiamondC And HeartC <> 0 Then lsuit = CardGameFramework.Suit.Hearts
        If DiamondC <= ClubC And DiamondC <= SpadeC And DiamondC <= HeartC And DiamondC <> 0 Then lsuit = CardGameFramework.Suit.Diamonds


        n = 0
        Dim candidateIndex As Integer = 0
        Dim safeLead As Boolean
        If ClubC <> 0 And HeartC <> 0 And SpadeC <> 0 And DiamondC <> 0 Then

            ' n becomes the highest PlayValue in the shortest suit, and candidateIndex its
            ' position.
            For x = 0 To p.Hand.NumCards - 1
                If p.Hand.Cards(x).Suit = lsuit And p.Hand.Cards(x).PlayValue > n Then
                    n = p.Hand.Cards(x).PlayValue
                    vface = p.Hand.Cards(x).FaceVal
                    candidateIndex = x
                End If
            Next

            ' A King always counts as a winning lead; on the first trick nothing else does. Later,
            ' the lead counts when every higher PlayValue of the suit, n+1 to 14, is already in
            ' waste. Example: a Queen (13) qualifies once that suit's King (14) has been played,
            ' as 1 card is found out of 14 - 13 = 1.
            safeLead = True
            If waste.Count = 0 Then
                If vface <> CardGameFramework.FaceValue.King Then safeLead = False
            Else
                If vface <> CardGameFramework.FaceValue.King Then

                    Dim cgotten As Integer = 0

                    ' Checks each higher PlayValue in turn and counts the matching cards of the
                    ' suit in waste.
                    For x = n + 1 To 14
                        For y = 0 To waste.Count - 1

                            If waste(y).Suit = lsuit And waste(y).PlayValue = x Then
                                cgotten = cgotten + 1
                            End If
                        Next
                    Next
                    If cgotten < (14 - n) Then safeLead = False
                End If
            End If
            If safeLead = True Then
                index = candidateIndex
            End If

            ' TG counts trumps already played. If the hand's trumps tc outnumber the 21 - TG - tc
            ' still unseen, it leads the card with the highest PlayValue. Example: tc 8 and TG 6
            ' leave 7 unseen, and 8 > 7.
            Dim TG As Integer = 0
            vface = CardGameFramework.FaceValue.Fool

            If index = -1 Then
                For x = 0 To waste.Count - 1
                    If waste(x).Suit = CardGameFramework.Suit.Trumps Then
                        TG = TG + 1
                    End If
                Next
                If tc <> 0 And tc > 21 - TG - tc Then
                    For x = 0 To p.Hand.NumCards - 1
                        If p.Hand.Cards(x).PlayValue > vface Then
                            vface = p.Hand.Cards(x).PlayValue
                            candidateIndex = x
                        End If
                    Next x
                    index = candidateIndex
                End If
            End If
            ' Fallback: the card of the longest plain suit with the highest PlayValue.
            If index = -1 Then
                vface = CardGameFramework.FaceValue.Fool
                For x = 0 To p.Hand.NumCards - 1
                    If p.Hand.Cards(x).PlayValue > vface And p.Hand.Cards(x).Suit = Ssuit Then
                        candidateIndex = x
                        vface = p.Hand.Cards(x).PlayValue
                    End If
                Next x

                index = candidateIndex
            End If

        Else
            ' Void in a plain suit: lead the last card in hand order.
            index = p.Hand.NumCards - 1

        End If

        ' An East lead is only loaded into ppbe here; it appears when PlaySecond("West") makes
        ' both trick images visible.
        p.Hand.Cards(index).IsCardUp = True
        If who = "West" Then
            LoadCard(ppbw, p.Hand.Cards(index))
            Dim k As Storyboard
            k = Me.FindResource("PlayWest")
            Me.BeginStoryboard(k)
            ppbw.Visibility = Windows.Visibility.Visible
        Else

            LoadCard(ppbe, p.Hand.Cards(index))

        End If

        ' The card joins the trick before it leaves the hand, so the trick holds the same Card
        ' object.
        trick.Add(p.Hand.Cards(index))
        p.Hand.Cards.RemoveAt(index)

        If who = "West" Then PlayerNameLabel.Content = "You - Click a card to play"
    End Sub
#End Region 'The First

#Region "PlaySecond"
    ''' <summary>
    ''' A computer player plays the second card of the trick
    ''' </summary>
    ''' <param name="who"></param>
    ''' <remarks></remarks>
    Private Sub PlaySecond(ByVal who As String)

        ' A computer second player chooses a face and suit, then finds that card in its hand.
        ' Following suit it plays the first card in hand order that beats the lead, which in a
        ' SortHand-sorted hand is its highest of that suit, else the last of the suit; void in a
        ' plain led suit, it plays its lowest trump face, or with no trumps its lowest-valued
        ' card.
        Dim index As Integer
        Dim ssuit As CardGameFramework.Suit
        Dim vface As CardGameFramework.FaceValue
        Dim cardfound As Boolean = False
        Dim p As New Player
        If who = "West" Then p = _West
        If who = "East" Then p = _East


        ' When the Fool leads, the second card sets the suit, so a non-trump card is chosen here.
        If trick(0).FaceVal = CardGameFramework.FaceValue.Fool Then
            Dim n As Integer = 0
            For Each c In p.Hand.Cards

                If c.PlayValue > n And c.Suit <> CardGameFramework.Suit.Trumps Then
                    n = c.FaceVal
                    ssuit = c.Suit

                End If
            Next
            vface = n
        Else

            For Each c In p.Hand.Cards
                If c.PlayValue > trick(0).PlayValue And c.Suit = trick(0).Suit And cardfound = False Then
                    ssuit = trick(0).Suit
                    vface = c.FaceVal
                    cardfound = True

                End If
            Next

            ' No higher card: scanning from the end finds the last card of the led suit in hand
            ' order.
            If cardfound = False Then
                Dim idex As Integer
                For idex = p.Hand.NumCards - 1 To 0 Step -1
                    If p.Hand.Cards(idex).Suit = trick(0).Suit And cardfound = False Then

                        cardfound = True
                        vface = p.Hand.Cards(idex).FaceVal
                        ssuit = trick(0).Suit

                    End If

                Next idex

            End If

            ' Void in a plain led suit: the lowest trump face other than the Fool; with no trumps,
            ' the card with the lowest PlayValue below the starting bound of 25.
            If Not cardfound And trick(0).Suit <> CardGameFramework.Suit.Trumps Then
                If p.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) Then
                    Dim tempFac As CardGameFramework.FaceValue = 10000
                    For Each c In p.Hand.Cards
                        If c.Suit = CardGameFramework.Suit.Trumps _
                            And c.FaceVal < tempFac _
                            And c.FaceVal <> CardGameFramework.FaceValue.Fool Then
                            tempFac = c.FaceVal
                            vface = c.FaceVal
                            ssuit = CardGameFramework.Suit.Trumps
                            cardfound = True
                        End If


                    Next
                Else
                    Dim p1 As Integer = 25
                    For Each c In p.Hand.Cards
                        If c.PlayValue < p1 Then
                            p1 = c.PlayValue
                            ssuit = c.Suit
                            vface = c.FaceVal
                        End If
                    Next

                    cardfound = True
                End If

                If Not cardfound AndAlso trick(0).Suit = CardGameFramework.Suit.Trumps _
                            AndAlso trick(0).FaceVal <> CardGameFramework.FaceValue.Fool Then
                    Dim t As Integer
                    For t = 0 To p.Hand.NumCards - 1
                        If p.Hand.Cards(t).Suit = CardGameFramework.Suit.Trumps _
                                AndAlso p.Hand.Cards(t).PlayValue > trick(0).PlayValue _
                                AndAlso cardfound = False Then
                            cardfound = True
                            ssuit = CardGameFramework.Suit.Trumps
                            vface = p.Hand.Cards(t).FaceVal
                        End If
                    Next t
                End If

                If Not cardfound AndAlso trick(0).Suit = CardGameFramework.Suit.Trumps _
                            AndAlso trick(0).FaceVal <> CardGameFramework.FaceValue.Fool Then
                    If p.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) Then

                        Dim t As Integer
                        For t = p.Hand.NumCards - 1 To 0 Step -1
                            If p.Hand.Cards(t).Suit = CardGameFramework.Suit.Trumps _
                                    AndAlso cardfound = False Then
                                cardfound = True
                                ssuit = CardGameFramework.Suit.Trumps
                                vface = p.Hand.Cards(t).FaceVal
                            End If
                        Next t
                    End If

                    If Not cardfound Then
                        Dim p1 As Integer = 25
                        For Each c In p.Hand.Cards
                            If c.PlayValue < p1 Then
                                p1 = c.PlayValue
                                ssuit = c.Suit
                                vface = c.FaceVal
                            End If
                        Next
                    End If
                End If
            End If
        End If


        ' The chosen card is located by face and suit; the last match in hand order wins.
        For x = 0 To p.Hand.NumCards - 1
            If p.Hand.Cards(x).FaceVal = vface And p.Hand.Cards(x).Suit = ssuit Then
                index = x
            End If
        Next x


        p.Hand.Cards(index).IsCardUp = True

        ' West playing second means East led: PlayEastThenWest animates both trick cards, and both
        ' images are shown together.
        If who = "West" Then
            LoadCard(ppbw, p.Hand.Cards(index))

            Dim k As Storyboard
            k = Me.FindResource("PlayEastThenWest")
            Me.BeginStoryboard(k)

            ppbe.Visibility = Windows.Visibility.Visible
            ppbw.Visibility = Windows.Visibility.Visible
        Else

            LoadCard(ppbe, p.Hand.Cards(index))
            ppbe.Visibility = Windows.Visibility.Visible
        End If
        ' The card becomes trick(1) and leaves the hand.
        trick.Add(p.Hand.Cards(index))
        p.Hand.Cards.RemoveAt(index)

    End Sub
#End Region 'Second

#Region "Play third"
    ''' <summary>
    ''' A computer player plays the third card of the trick
    ''' </summary>
    ''' <param name="who"></param>
    ''' <remarks></remarks>
    Private Sub PlayThird(ByVal who As String)
        ' A computer third player chooses knowing both earlier cards. It overtakes with the
        ' cheapest sufficient card where it scans from the end of the hand, and otherwise plays
        ' low.
        Dim index As Integer
        Dim cardfound As Boolean = False
        Dim p As New Player

        If who = "East" Then p = _East
        If who = "West" Then p = _West
        cardfound = False


        Dim ss As CardGameFramework.Suit

        ' Led suit, or the second card's suit when the Fool led.
        If trick(0).FaceVal <> CardGameFramework.FaceValue.Fool Then
            ss = trick(0).Suit
        Else
            ss = trick(1).Suit
        End If

        ' trickHigh becomes the higher led-suit value of the two table cards, or stays 0 if
        ' neither matches.
        Dim trickHigh As Integer = 0
        If trick(0).Suit = ss And trick(0).PlayValue > trickHigh Then
            trickHigh = trick(0).PlayValue
        End If

        If trick(1).Suit = ss And trick(1).PlayValue > trickHigh Then
            trickHigh = trick(1).PlayValue
        End If


        ' No trump on the table: scanning from the end, play the last card of the led suit that
        ' beats trickHigh, else the last card of the led suit; void, play the last non-Fool trump,
        ' else the lowest-valued card.
        If trick(0).Suit <> CardGameFramework.Suit.Trumps And trick(1).Suit <> CardGameFramework.Suit.Trumps Then
            For x = p.Hand.NumCards - 1 To 0 Step -1
                If p.Hand.Cards(x).Suit = ss And p.Hand.Cards(x).PlayValue > trickHigh And cardfound = False Then
                    cardfound = True
                    index = x

                End If
            Next

            If cardfound = False Then
                For x = p.Hand.NumCards - 1 To 0 Step -1
                    If p.Hand.Cards(x).Suit = ss And cardfound = False Then
                        cardfound = True
                        index = x

                    End If
                Next
            End If

            If Not cardfound And p.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) Then

                For x = p.Hand.NumCards - 1 To 0 Step -1
                    If p.Hand.Cards(x).Suit = CardGameFramework.Suit.Trumps _
                            AndAlso p.Hand.Cards(x).FaceVal <> CardGameFramework.FaceValue.Fool _
                            AndAlso cardfound = False Then
                        index = x
                        cardfound = True
                    End If
                Next
            ElseIf cardfound = False Then
                Dim n As Integer = 1000
                For c = 0 To p.Hand.NumCards - 1
                    If p.Hand.Cards(c).PlayValue < n Then
                        n = p.Hand.Cards(c).PlayValue
                        index = c
                    End If
                Next c
            End If
        ElseIf trick(0).Suit = CardGameFramework.Suit.Trumps AndAlso trick(0).FaceVal <> CardGameFramework.FaceValue.Fool Then
            If p.Hand.ContainsSuit(CardGameFramework.Suit.Trumps) Then
                For x = 0 To p.Hand.NumCards - 1
                    If p.Hand.Cards(x).PlayValue > trickHigh And p.Hand.Cards(x).Suit = CardGameFramework.Suit.Trumps _
                               AndAlso cardfound = False Then
                        index = x
                        cardfound = True
                    End If
                Next x
                If cardfound = False Then
                    For x = p.Hand.NumCards - 1 To 0 Step -1
                        If p.Hand.Cards(x).Suit = CardGameFramework.Suit.Trumps And cardfound = False Then
                            index = x
                            cardfound = True
                        End If
                    Next x
                End If
            Else
                Dim ix As Integer = 1000
                For x = p.Hand.NumCards - 1 To 0 Step -1
                    If p.Hand.Cards(x).PlayValue < ix Then
                        ix = p.Hand.Cards(x).PlayValue
                        index = x
                        cardfound = True
                    End If
                Next x

            End If
        Else
            ' Otherwise the led suit was trumped or the Fool led: follow with the last card of the
            ' led suit if possible; else overtrump the second card with the last trump that beats
            ' it, else play the last trump, else the lowest-valued card.
            If p.Hand.ContainsSuit(ss) Then
                For x = p.Hand.NumCards - 1 To 0 Step -1
                    If p.Hand.Cards(x).Suit = ss And cardfound = False Then
                        cardfound = True
                        index = x
                    End If
                Next x
            Else
                For x = p.Hand.NumCards - 1 To 0 Step -1
                    If p.Hand.Cards(x).PlayValue > trick(1).PlayValue And p.Hand.Cards(x).Suit = CardGameFramework.Suit.Trumps And
                    cardfound = False Then
                        index = x
                        cardfound = True
                    End If
                Next

                If cardfound = False Then
                    For x = p.Hand.NumCards - 1 To 0 Step -1
                        If p.Hand.Cards(x).Suit = CardGameFramework.Suit.Trumps And cardfound = False Then
                            index = x
                            cardfound = True
                        End If
                    Next
                End If

                If cardfound = False Then
                    Dim n As Integer = 1000
                    For x = 0 To p.Hand.NumCards - 1
                        If p.Hand.Cards(x).PlayValue < n Then
                            n = p.Hand.Cards(x).PlayValue
                            index = x
                        End If

                    Next
                End If
            End If
        End If


        p.Hand.Cards(index).IsCardUp = True

        If who = "East" Then

            ' PlayThird("East") comes after a West lead and the human's card; the cloned PlayEast
            ' storyboard shows Continue through sc_Completed when it ends.
            LoadCard(ppbe, p.Hand.Cards(index))

            If Leader <> "You" Then
                Dim k As Storyboard
                k = CType(Me.FindResource("PlayEast"), Storyboard).Clone()
                AddHandler k.Completed, AddressOf sc_Completed
                Me.BeginStoryboard(k)
                ppbe.Visibility = Windows.Visibility.Visible
            End If
        Else
            LoadCard(ppbw, p.Hand.Cards(index))
            Dim k As Storyboard
            k = CType(Me.FindResource("PlayEastThenWest"), Storyboard).Clone()
            ' Continue appears only after the third card's animation ends, in sc_Completed. The
            ' handler goes on a copy, so it neither piles up nor fires for PlaySecond.
            AddHandler k.Completed, AddressOf sc_Completed
            Me.BeginStoryboard(k)
            ppbw.Visibility = Windows.Visibility.Visible
            ppbe.Visibility = Windows.Visibility.Visible
        End If

        ' The card becomes trick(2), completing the trick that Points scores on the next Continue.
        trick.Add(p.Hand.Cards(index))
        p.Hand.Cards.RemoveAt(index)

    End Sub
#End Region 'third cad played

#Region "button enabling"
    ''' <summary>
    ''' Runs when the third card's animation ends, so the trick is ready to score;
    ''' btnContinue_IsVisibleChanged still hides Continue if the human has not played.
    ''' </summary>
    Private Sub sc_Completed(ByVal sender As Object, ByVal e As System.EventArgs)
        btnContinue.Visibility = Windows.Visibility.Visible
    End Sub
#End Region

#Region "ChooseFromKitty"
    ''' <summary>
    ''' A computer dealer exchanges its lowest cards for the high cards of the kitty
    ''' </summary>
    ''' <param name="wp"></param>
    ''' <remarks></remarks>
    Private Sub ChooseFromKitty(ByVal wp As String)

        ' A computer dealer takes every kitty card with PlayValue above 10 or equal to 0, which on
        ' CfromTag's scale means courts, trumps and a zero-valued card, and for each one gives
        ' back its lowest-valued non-Fool card. Example: a kitty holding a King of Spades and one
        ' trump means two swaps with the hand's two lowest cards.
        Dim p As New Player

        Dim FromDog As New List(Of CardGameFramework.Card)

        If wp = "West" Then p = _West
        If wp = "East" Then p = _East

        For c = 0 To 5
            If _dog.Hand.Cards(c).PlayValue > 10 Or _dog.Hand.Cards(c).PlayValue = 0 Then FromDog.Add(_dog.Hand.Cards(c))
        Next


        ' With nothing worth taking, the hand is left as dealt and is not re-sorted.
        If FromDog.Count <= 0 Then Exit Sub

        For Each t In FromDog
            Dim tt As CardGameFramework.Card
            Dim n As Integer
            Dim p1 As Integer = 10000
            ' Each pass rescans all 24 cards, including ones just taken from the kitty; the hand
            ' stays at 24 because each swap removes one card and adds one.
            For c = 0 To 23
                If p.Hand.Cards(c).PlayValue < p1 AndAlso p.Hand.Cards(c).Suit <> CardGameFramework.Suit.Fool Then
                    p1 = p.Hand.Cards(c).PlayValue
                    n = c
                End If
            Next


            ' tt, the lowest card, goes into the kitty while t joins the end of the hand, so the
            ' kitty keeps six cards.
            tt = p.Hand.Cards(n)

            p.Hand.Cards.RemoveAt(n)
            p.Hand.Cards.Add(t)
            _dog.Hand.Cards.Remove(t)
            _dog.Hand.Cards.Add(tt)
        Next

        ' The hand is re-sorted with the hand's own SortHand method, not this window's, before
        ' meld and play.
        p.Hand.SortHand(p.Hand)
        FromDog.Clear()
    End Sub
#End Region

#Region "MouseClick to continue"
    ''' <summary>
    ''' mouse handler for continue button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Image1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Image1.MouseDown


        ' Clicking Image1 acts as the Continue button, but only while that button is visible.
        If btnContinue.Visibility = Windows.Visibility.Visible Then

            Btn_Continue_Click(sender, e)
        End If
    End Sub
#End Region

#Region "optionsWindow"
    Private Sub BtnOptions_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnOptions.Click
        My.Windows.OptionsWindow.Show()
    End Sub
#End Region

#Region "WinningDSiplay"
    ''' <summary>
    ''' If the game is over, show a randon trump card
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WinningDisplay()
        ' Shows a random major trump with its description: Int(22 * Rnd()) gives 0 to 21, which
        ' indexes both Description and the image file, e.g. 7 loads "/Images/BigTrumps/tr7.jpg".
        ' Randomize reseeds from the system timer so the choice varies between runs.
        Randomize()
        Dim imagePath As String
        Dim tcard As Integer = CType(Int(22 * Rnd()), Integer)
        Dim anim As Storyboard
        Dim Description(21) As String

        Description(0) = "With all his worldly possessions in one small pack, the Fool travels he knows not where. So filled with visions and daydreams is he, " &
        "that he doesn't see the cliff he is likely to fall over. At his heel, a small dog harries him (or tries to warn him of a possible mis-step). "

        Description(1) = "Skillful, self-confident, a powerful magus with the Infinite as a halo floating above his head, the Magician reveals all possibilities - " &
        "the Sword, Cup, Wand and Pentacle are laid out before him."

        Description(2) = "A beautiful and mysterious lady enthroned between two pillars and illuminated by the moon, the High Priestess has secret knowledge to impart."

        Description(3) = "The golden-haired Empress walks through a garden lush with grain and an abundance of fruit.  She is the giver of Earthly gifts."

        Description(4) = "The Emperor atop his stone throne rules the empire he created.  His leadership is as solid as the mountains that surround him."

        Description(5) = "A wise and holy man, the Heirophant passes on his teachings to those acolytes that kneel before him."

        Description(6) = "Adam and Eve with fruit in hand stand under the trees with Cupid hovering.  Their choices, made in love, set them onto their path to their future."

        Description(7) = "The charioteer succeeds in battle by attacking from the side.  Controlling the horses, " &
        "who appear to be trying to pull in opposite directions, will require confidence and a firm hand to the reins."

        Description(8) = "The maiden's pure and innocent strength prove more than enough to tame the fierce lion."

        Description(9) = "Carrying his staff and lantern the Hermit travels a barren landscape.  Always moving, searching, " &
        "but with time to contemplate his journey."

        Description(10) = "Mythical beasts (Lion, Bull, Cherub and Eagle) represent the four corners of the universe as the Wheel of Fortune turns in the center.  " &
        "Cherubs atop the wheel are disinterested in the eventual outcome of a spin of Chance."

        Description(11) = "Justice sits her throne and looks on with impartial interest as she wields a sharp sword in her right hand and the scales in her left."

        Description(12) = "The Hanged Man appears contemplative in his uncormfortable position.  " &
        "But clearly his vulnerablity has led to illumination as evidenced by the halo around his head."

        Description(13) = "Death in his armor atop his black charger strides across a devastated landscape.  All before him, of whatever age, must face him."

        Description(14) = "Standing on the waves of an ocean which runs to towering mountains in the background, the angel is mixing " &
        "the contents of her two cups, perhaps to dilute or somehow blend their properties."

        Description(15) = "The goat-horned Devil looks down over his acolytes indulging in every earthly pleasure."

        Description(16) = "The residents of the Tower in their self-importance and delusion are thrown to their deaths below by the brilliant bolt of Truth's lightening."

        Description(17) = "On a clear starry night a beautiful girl fills a pool of water from her urn.  Stop to drink.  Refresh yourself and look to that brightest Star " &
        "which seems to stand as a guide to a hopeful path ahead."

        Description(18) = "The Moon reigns over a night-shrouded land where dogs howl at the moon and potential danger emerges from the deeps."

        Description(19) = "The golden Sun beams warmth and energy down onto the frolicing children and flowers.  All below will have their 'day in the Sun'."

        Description(20) = "Six fiery angels blow their trumpets from on high - and the dead rise from their graves on this Judgement Day, innocent and fully healed."

        Description(21) = "The Lion, Bull, Cherub and Eagle representing the four corners of the universe are encompassed by the view " &
        "of the dancer at the center of the World.  She sees all and finds favor in it."

        TextBlockWin.Text = Description(tcard)

        imagePath = "/Images/BigTrumps/tr" + CType(tcard, String) + ".jpg"
        Dim newCard As New BitmapImage
        newCard.BeginInit()
        newCard.UriSource = New Uri(imagePath, UriKind.Relative)
        newCard.EndInit()
        ImageWin.Source = newCard
        ImageWin.Visibility = Windows.Visibility.Visible
        TextBlockWin.Visibility = Windows.Visibility.Visible

        ' The ShowBigTrump storyboard runs over the image and text just made visible.
        anim = Me.FindResource("ShowBigTrump")
        Me.BeginStoryboard(anim)

    End Sub
#End Region '' If the game is over, show a randon trump card

#Region "Animation completed"
    ''' <summary>
    ''' When the human's card animation ends, Continue appears only if East led, since the human
    ''' then played last; otherwise the third card is still to come and sc_Completed shows Continue.
    ''' </summary>
    Private Sub sy_Completed(ByVal sender As Object, ByVal e As System.EventArgs)


        If Leader = "East" Then

            btnContinue.Visibility = Windows.Visibility.Visible
        Else

            btnContinue.Visibility = Windows.Visibility.Hidden
        End If


    End Sub
#End Region

#Region "Button Enabling"
    ''' <summary>
    ''' Any attempt to show Continue while played is False is undone at once, so Continue cannot
    ''' appear before the human has played in the trick.
    ''' </summary>
    Private Sub btnContinue_IsVisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles btnContinue.IsVisibleChanged
        If played = False Then btnContinue.Visibility = Windows.Visibility.Hidden

    End Sub
#End Region

End Class
