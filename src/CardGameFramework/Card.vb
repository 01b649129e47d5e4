Namespace CardGameFramework
''' <summary>
''' One tarot card. PlayValue ranks it in play: Fool 0, plain cards 1 to 14, trumps 100 to 2100.
''' </summary>
Public Class Card

    Public Property Suit As Suit
    Public Property FaceVal As FaceValue
    Public Property PlayValue As Integer
    Public Property IsCardUp As Boolean

    Public Sub New(ByVal suit As Suit, ByVal faceValue As FaceValue, ByVal playValue As Integer, ByVal isCardUp As Boolean)
        Me.Suit = suit
        FaceVal = faceValue
        Me.PlayValue = playValue
        Me.IsCardUp = isCardUp
    End Sub

    ''' <summary>
    ''' The name a player reads, e.g. "King of Hearts", and ppb1_Click matches cards by it. The
    ''' Fool is just "Fool".
    ''' </summary>
    Public Overrides Function ToString() As String
        If FaceVal = FaceValue.Fool Then Return "Fool"
        Return FaceVal.ToString() + " of " + Suit.ToString()
    End Function

End Class
End Namespace
