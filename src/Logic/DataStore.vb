Namespace Passwordstate

    ''' <summary>
    ''' The data file App_Data/Database.xml: a DataSet with its schema, read whole and written back
    ''' whole, both under one lock. Rows are found in code, never by filter expressions.
    ''' </summary>
    Friend NotInheritable Class DataStore
        Private Shared ReadOnly FileLock As New Object()

        Private Shared ReadOnly Property FilePath As String
            Get
                Return HttpContext.Current.Server.MapPath("~/App_Data/Database.xml")
            End Get
        End Property

        ''' <summary>The signed-in user, from the session.</summary>
        Friend Shared ReadOnly Property UserID As Integer
            Get
                Return CInt(HttpContext.Current.Session("UserID"))
            End Get
        End Property

        Friend Shared Function Load() As DataSet
            SyncLock FileLock
                Dim data As New DataSet()
                data.ReadXml(FilePath, XmlReadMode.ReadSchema)
                Return data
            End SyncLock
        End Function

        ''' <summary>Loads the data, lets change alter it and writes it back, with no other reader or writer between.</summary>
        Friend Shared Sub Update(change As Action(Of DataSet))
            SyncLock FileLock
                Dim data As DataSet = Load()
                change(data)
                data.WriteXml(FilePath, XmlWriteMode.WriteSchema)
            End SyncLock
        End Sub

        Friend Shared Function FindRow(table As DataTable, column As String, value As Integer) As DataRow
            Return table.Rows.Cast(Of DataRow)().FirstOrDefault(Function(row) CInt(row(column)) = value)
        End Function

        Friend Shared Function NextID(table As DataTable, column As String) As Integer
            Return table.Rows.Cast(Of DataRow)().Select(Function(row) CInt(row(column))).DefaultIfEmpty(0).Max() + 1
        End Function
    End Class

End Namespace
