''' <summary>
''' Empty subclass; all behaviour comes from the WPF System.Windows.Application base.
''' </summary>
Public Class Application
    Inherits System.Windows.Application

End Class
