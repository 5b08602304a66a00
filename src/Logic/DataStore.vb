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

        ''' <summary>The data as this request first read it: the page asks once per list row, so the file is read once.</summary>
        Friend Shared Function Load() As DataSet
            Dim items As IDictionary = HttpContext.Current.Items
            If items(FilePath) Is Nothing Then items(FilePath) = ReadFile()
            Return DirectCast(items(FilePath), DataSet)
        End Function

        ''' <summary>Reads the file afresh, lets change alter the data and writes it back, with no other reader or writer between.</summary>
        Friend Shared Sub Update(change As Action(Of DataSet))
            SyncLock FileLock
                Dim data As DataSet = ReadFile()
                change(data)
                data.WriteXml(FilePath, XmlWriteMode.WriteSchema)
                HttpContext.Current.Items(FilePath) = data
            End SyncLock
        End Sub

        Private Shared Function ReadFile() As DataSet
            SyncLock FileLock
                Dim data As New DataSet()
                data.ReadXml(FilePath, XmlReadMode.ReadSchema)
                Return data
            End SyncLock
        End Function

        Friend Shared Function FindRow(table As DataTable, column As String, value As Integer) As DataRow
            Return table.Rows.Cast(Of DataRow)().FirstOrDefault(Function(row) CInt(row(column)) = value)
        End Function

        Friend Shared Function NextID(table As DataTable, column As String) As Integer
            Return table.Rows.Cast(Of DataRow)().Select(Function(row) CInt(row(column))).DefaultIfEmpty(0).Max() + 1
        End Function
    End Class

End Namespace
