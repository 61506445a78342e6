''' <summary>
''' Generalizes the Id-Text mapping for ComboBoxes, preventing manual property declarations.
''' </summary>
Public Class ComboItem
    Public Property Id As Integer
    Public Property DisplayText As String

    ''' <summary>
    ''' Id is the value read back from the selected item, and DisplayText is what the list shows.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal text As String)
        Me.Id = id
        Me.DisplayText = text
    End Sub

    ' Overriding ToString ensures the ComboBox displays the Text property automatically 
    ' when DisplayMember is left blank.
    Public Overrides Function ToString() As String
        Return Me.DisplayText
    End Function
End Class
