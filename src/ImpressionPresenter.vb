''' <summary>
''' Inserts one ad_impression row on the EmailTracking connection and reports success or failure to
''' the view it was built with.
''' </summary>
Public Class ImpressionPresenter
    Private ReadOnly view As IReceiptViewImpression

    Public Sub New(view As IReceiptViewImpression)
        Me.view = view
    End Sub

    ''' <summary>
    ''' Records one impression as a row, then tells the view whether it was recorded.
    ''' </summary>
    Public Sub AddAdImpression(adId As Short, userName As String, url As String, imageName As String, impressions As Integer, clicks As Integer)
        Try
            Using connection As New NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("EmailTracking").ConnectionString),
                  command As New NpgsqlCommand("INSERT INTO ad_impression VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", connection)
                For Each value In {adId, userName, url, imageName, impressions, clicks}
                    ' Naming each parameter p plus the count already added gives p0 to p5 in
                    ' argument order, which fills the VALUES list by position.
                    command.Parameters.AddWithValue("p" & command.Parameters.Count, value)
                Next
                connection.Open()
                command.ExecuteNonQuery()
            End Using
            view.AdImpression = True
        Catch ex As NpgsqlException
            view.AdImpression = False
        End Try
    End Sub
End Class
