Namespace Passwordstate

    ''' <summary>
    ''' Password lists and folders. Each row returned carries the PasswordLists columns plus
    ''' Permissions: the signed-in user's rights to it (V, G, M or A), or "" where none.
    ''' </summary>
    Public NotInheritable Class PasswordList

        ''' <summary>
        ''' The lists and folders the user has rights to whose name contains the filter (equals it
        ''' when exactMatch), private ones only when privateListsOnly is "True"; at most nodeLimit
        ''' rows when it is above 0, top levels first.
        ''' </summary>
        Public Shared Function QueryPasswordListsNavTree(filter As String, exactMatch As Boolean, privateListsOnly As String, nodeLimit As Integer) As DataTable
            Return ListRows(Function(row, permission) permission <> "" AndAlso NameMatches(row, filter, exactMatch) AndAlso
                                (privateListsOnly <> "True" OrElse CBool(row("PrivatePasswordList"))), nodeLimit)
        End Function

        ''' <summary>Every list and folder whose name contains the filter (equals it when exactMatch).</summary>
        Public Shared Function QueryPasswordListAccess_All(filter As String, exactMatch As Boolean) As DataTable
            Return ListRows(Function(row, permission) NameMatches(row, filter, exactMatch), 0)
        End Function

        ''' <summary>The lists and folders directly under parentID.</summary>
        Public Shared Function GetPasswordsChildNodes(parentID As Integer) As DataTable
            Return ListRows(Function(row, permission) CInt(row("ParentListID")) = parentID, 0)
        End Function

        ''' <summary>Whether both lists have the same generic field settings, so records fit either.</summary>
        Public Shared Function CheckCompatibleGenericFieldSettings(sourceListID As Integer, targetListID As Integer) As Boolean
            Dim lists As DataTable = DataStore.Load().Tables("PasswordLists")
            Dim source As DataRow = DataStore.FindRow(lists, "PasswordListID", sourceListID)
            Dim target As DataRow = DataStore.FindRow(lists, "PasswordListID", targetListID)
            Return source IsNot Nothing AndAlso target IsNot Nothing AndAlso
                source("GenericFieldSettings").ToString() = target("GenericFieldSettings").ToString()
        End Function

        Private Shared Function NameMatches(row As DataRow, filter As String, exactMatch As Boolean) As Boolean
            Dim name As String = row("PasswordList").ToString().ToLowerInvariant()
            filter = filter.ToLowerInvariant()
            Return If(exactMatch, name = filter, name.Contains(filter))
        End Function

        ''' <summary>The rows that include accepts, by depth then name, at most limit of them when limit is above 0.</summary>
        Private Shared Function ListRows(include As Func(Of DataRow, String, Boolean), limit As Integer) As DataTable
            Dim data As DataSet = DataStore.Load()
            Dim permissions As New Dictionary(Of Integer, String)
            For Each row As DataRow In data.Tables("Permissions").Rows
                If CInt(row("UserID")) = DataStore.UserID Then permissions(CInt(row("PasswordListID"))) = row("Permissions").ToString()
            Next
            Dim result As DataTable = data.Tables("PasswordLists").Clone()
            result.Columns.Add("Permissions", GetType(String))
            Dim rows = From row In data.Tables("PasswordLists").Rows.Cast(Of DataRow)()
                       Let permission = If(permissions.ContainsKey(CInt(row("PasswordListID"))), permissions(CInt(row("PasswordListID"))), "")
                       Where include(row, permission)
                       Let path = row("TreePath").ToString()
                       Order By If(path = "\", 0, path.Count(Function(c) c = "\"c)), row("PasswordList").ToString()
                       Select row.ItemArray.Concat({permission}).ToArray()
            For Each values As Object() In If(limit > 0, rows.Take(limit), rows)
                result.Rows.Add(values)
            Next
            Return result
        End Function
    End Class

End Namespace
