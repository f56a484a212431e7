''' <summary>
''' One deleted object as a row of the grid. The grid makes a column of each public property.
''' </summary>
Public Class Report_Deleted
    Public Sub New(status As Image, name As String, whenCreated As DateTime, whenChanged As DateTime, lastKnownParent As String)
        Me.Status = status
        Me.Name = name
        Me.WhenCreated = whenCreated
        Me.WhenChanged = whenChanged
        Me.LastKnownParent = lastKnownParent
    End Sub

    Public ReadOnly Property Status As Image
    Public ReadOnly Property Name As String
    Public ReadOnly Property WhenCreated As DateTime
    Public ReadOnly Property WhenChanged As DateTime
    Public ReadOnly Property LastKnownParent As String
End Class
