Imports System.Data.Odbc

Namespace SydaNo

''' <summary>
''' A query against an ODBC data source name. ExecuteQuery fills TableResults with the rows.
''' </summary>
Public Class Document

    Private connectionText As String

    Public Property TableResults As DataTable

    Public Shared Function DatabaseInstanceFromDSN(dsn As String, UserID As String) As Document
        Return New Document With {.connectionText = "DSN=" & dsn & ";UID=" & UserID}
    End Function

    Public Sub ExecuteQuery(commandQuery As String)
        Using cnt As New OdbcConnection(connectionText), adapter As New OdbcDataAdapter(commandQuery, cnt)
            TableResults = New DataTable
            adapter.Fill(TableResults)
        End Using
    End Sub

End Class
End Namespace
