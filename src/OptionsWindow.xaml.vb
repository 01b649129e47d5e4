''' <summary>
''' Shows and changes the settings the game reads: the card set, sound, and the game score that
''' ends a game.
''' </summary>
Partial Public Class OptionsWindow

    Private Sub wndOptions_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' TrumpSet 0, 1 and 2 are the three items of the card set list, in that order.
        CmbCardSet.SelectedIndex = My.Settings.TrumpSet
        ChkSound.IsChecked = My.Settings.UseSound
        TxtPoints.Text = CStr(My.Settings.Points2Win)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Dim points As Integer
        ' The game ends when a score reaches this, so it must be a whole number above 0.
        If Not Integer.TryParse(TxtPoints.Text, points) OrElse points <= 0 Then
            MsgBox("Points to win a game must be a whole number above 0.")
            Exit Sub
        End If

        My.Settings.TrumpSet = CmbCardSet.SelectedIndex
        My.Settings.UseSound = ChkSound.IsChecked
        My.Settings.Points2Win = points
        ' Saving also keeps FirstRun False, which wndPlay_Loaded set on the first run.
        My.Settings.Save()
        Close()
    End Sub

End Class
