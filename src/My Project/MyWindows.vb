Namespace My

    Friend Module MyWindowsProperty

        ''' <summary>
        ''' My.Windows: the windows the program opens on demand.
        ''' </summary>
        Friend ReadOnly Property Windows As New MyWindows
    End Module

    Friend NotInheritable Class MyWindows

        Private _optionsWindow As Global.calvafen.OptionsWindow

        ''' <summary>
        ''' The one Options window; a new one once the last was closed, since a closed window
        ''' cannot be shown again.
        ''' </summary>
        Public ReadOnly Property OptionsWindow As Global.calvafen.OptionsWindow
            Get
                If _optionsWindow Is Nothing Then
                    _optionsWindow = New Global.calvafen.OptionsWindow
                    AddHandler _optionsWindow.Closed, Sub() _optionsWindow = Nothing
                End If
                Return _optionsWindow
            End Get
        End Property
    End Class
End Namespace
