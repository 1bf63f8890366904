''' <summary>
''' Implementers receive notifications through one update method that takes four strings.
''' </summary>
Public Interface IObserver
    Sub update(ByVal wMsg As String, ByVal wParam As String, ByVal lParam As String, ByVal sendby As String)
End Interface
