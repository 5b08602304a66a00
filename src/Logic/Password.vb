Namespace Passwordstate

    ''' <summary>Password records; each move or copy writes an Auditing row naming source and target.</summary>
    Public NotInheritable Class Password

        ''' <summary>
        ''' Gives False both when no record has that ID and when its PasswordResetEnabled column is
        ''' false. It reads the data this request has already loaded rather than the file afresh.
        ''' </summary>
        Public Shared Function CheckIfPasswordResetEnabled(passwordID As Integer) As Boolean
            Dim password As DataRow = DataStore.FindRow(DataStore.Load().Tables("Passwords"), "PasswordID", passwordID)
            Return password IsNot Nothing AndAlso CBool(password("PasswordResetEnabled"))
        End Function

        Public Shared Sub MovePassword(passwordID As Integer, targetListID As Integer, targetList As String, sourceListID As Integer, sourceList As String, sourceTreePath As String, targetTreePath As String)
            ' The lookup, the list change and the audit row all run inside DataStore.Update, so
            ' they reach the file together under its lock. An unknown passwordID makes FindRow
            ' return Nothing, the next line then throws, and nothing is written.
            DataStore.Update(
                Sub(data)
                    Dim password As DataRow = DataStore.FindRow(data.Tables("Passwords"), "PasswordID", passwordID)
                    password("PasswordListID") = targetListID
                    ' Each place is written as tree path, backslash, list name. For example,
                    ' "\Infrastructure" and "Web Servers" give "\Infrastructure\Web Servers".
                    Audit(data, passwordID, "Password Moved", password, sourceTreePath & "\" & sourceList, targetTreePath & "\" & targetList)
                End Sub)
        End Sub

        ''' <summary>Copies the record into the target list; a "CopyLink" copy is linked to its source.</summary>
        Public Shared Sub CopyPassword(passwordID As Integer, targetListID As Integer, targetList As String, sourceList As String, copyType As String, sourceTreePath As String, targetTreePath As String)
            DataStore.Update(
                Sub(data)
                    Dim passwords As DataTable = data.Tables("Passwords")
                    Dim source As DataRow = DataStore.FindRow(passwords, "PasswordID", passwordID)
                    Dim copy As DataRow = passwords.NewRow()
                    ' ItemArray copies every column, Title included. The three assignments that
                    ' follow then replace the ID, the list and the link.
                    copy.ItemArray = source.ItemArray
                    ' NextID runs before the copy is added, so it is the highest existing ID plus
                    ' one. For example, IDs 1, 2 and 3 give 4.
                    copy("PasswordID") = DataStore.NextID(passwords, "PasswordID")
                    copy("PasswordListID") = targetListID
                    copy("LinkedPasswordID") = If(copyType = "CopyLink", passwordID, 0)
                    passwords.Rows.Add(copy)
                    ' The audit names the source record's ID and title, not those of the new copy.
                    Audit(data, passwordID, If(copyType = "CopyLink", "Password Copied and Linked", "Password Copied"), source,
                          sourceTreePath & "\" & sourceList, targetTreePath & "\" & targetList)
                End Sub)
        End Sub

        Private Shared Sub Audit(data As DataSet, passwordID As Integer, activity As String, password As DataRow, source As String, target As String)
            Dim auditing As DataTable = data.Tables("Auditing")
            ' The values fill the Auditing columns by position: AuditID (highest plus one), time,
            ' signed-in user, password, activity, description. The table's column order must stay
            ' in step with this list.
            auditing.Rows.Add(DataStore.NextID(auditing, "AuditID"), DateTime.Now, DataStore.UserID, passwordID, activity,
                              String.Format("'{0}' from {1} to {2}", password("Title"), source, target))
        End Sub
    End Class

End Namespace
