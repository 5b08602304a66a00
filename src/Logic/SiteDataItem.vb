Namespace Passwordstate

    ''' <summary>One item of the flat list that the destination tree binds to.</summary>
    Public Class SiteDataItem

        Public Sub New(id As Integer, parentID As Integer, text As String)
            Me.ID = id
            Me.ParentID = parentID
            Me.Text = text
        End Sub

        Public Property ID As Integer
        Public Property ParentID As Integer
        Public Property Text As String
    End Class

End Namespace
