''' <summary>
''' What one run of the module reports: the activity writes InformationList, WarningList and
''' ErrorList to the workflow log in that order. Success is True when ErrorList is empty.
''' </summary>
<Serializable>
Public Class ActivityResults
    Public Property InformationList As New List(Of String)
    Public Property WarningList As New List(Of String)
    Public Property ErrorList As New List(Of String)
    Public Property Success As Boolean
End Class
