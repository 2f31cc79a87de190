' Saves a text value against an ID in Product_Thing, inserting a new row or updating the existing
' one. It first counts the rows with that ID, then reuses the same command for the write it
' picked. Any exception comes back as its message, and success returns an empty string.
Imports System.Drawing.Printing
Imports System.Data.SqlClient

Public Class BzProductThing
    Public Shared Function InsertThingText(ThingID As Long, Thingstr As String) As String
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim cn As SqlConnection = New SqlConnection(WeltaTro.BzSQL.connectionString)
        Try
            cn.Open()
            cmd.Connection = cn
            With cmd
                .CommandType = CommandType.Text
                .CommandText = "Select Count(*) from Product_Thing where ID=@ID"
                .Parameters.Clear()
                .Parameters.Add("@ID", SqlDbType.Int).Value = ThingID
                ' A count of 0 picks the insert. For example, ID 5 with no row gives an insert,
                ' and ID 5 with one row gives an update.
                Dim count As Integer = .ExecuteScalar()
                If count = 0 Then
                    .CommandText = "Insert into Product_Thing (ID,Things) Values (@ID,@Things)"
                Else
                    .CommandText = "Update Product_Thing set Things=@Things where ID=@ID"
                End If
                ' The write needs @Things as well as @ID, so both are added again on the cleared
                ' collection.
                .Parameters.Clear()
                .Parameters.Add("@ID", SqlDbType.Int).Value = ThingID
                .Parameters.Add("@Things", SqlDbType.NVarChar, 4000).Value = Thingstr

                .ExecuteNonQuery()
            End With

        Catch ex As Exception
            ' Returning here still runs the Finally block, so the connection is closed on failure
            ' too.
            Return ex.Message
        Finally
            cn.Close()
            cmd.Dispose()
        End Try
        Return ""
    End Function
End Class
