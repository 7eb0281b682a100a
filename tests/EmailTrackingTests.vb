''' <summary>
''' Drives the running tracking page over HTTP, then checks its redirect target and the
''' ad_impression rows stored under that exact URL.
''' </summary>
Public Class EmailTrackingTests
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    ''' <summary>
    ''' A fresh visit value keeps each test's rows apart from other runs.
    ''' </summary>
    Private ReadOnly page As String = "http://127.0.0.1:8080/CydeTec_EmailTracking.aspx?checkbox=1&visit=" & Guid.NewGuid().ToString()

    Private Function Redirect(url As String) As String
        Dim response = client.GetAsync(url).Result
        Assert.Equal(302, CInt(response.StatusCode))
        Return response.Headers.Location.OriginalString
    End Function

    ''' <summary>
    ''' Joins the matching rows into one string; with no rows, NULL comes back as an empty string.
    ''' </summary>
    Private Function Query(Optional sql As String = "SELECT string_agg(concat_ws(' ', ad_id, user_name <> '', image_name, impressions, clicks), ',') FROM ad_impression WHERE url = @page") As String
        Using database As New NpgsqlConnection("Host=localhost;Database=emailtracking;Username=emailtracking;Password=emailtracking"),
              command As New NpgsqlCommand(sql, database)
            database.Open()
            command.Parameters.AddWithValue("page", page)
            Return command.ExecuteScalar()?.ToString()
        End Using
    End Function

    <Fact>
    Public Sub OnlineReceiptRecordsTheImpression()
        Assert.Equal("/CydeTec/User/OnlineReceipt.aspx", Redirect(page))
        ' One row: ad 3, a non-empty user name, the banner image, one impression and no clicks.
        Assert.Equal("3 t LORVOZA_Banner.jpg 1 0", Query())
    End Sub

    <Fact>
    Public Sub OtherCheckboxGoesToMailFaxReceipt()
        Assert.Equal("/CydeTec/User/MailFaxReceipt.aspx", Redirect(page.Replace("=1", "=2")))
    End Sub

    <Fact>
    Public Sub UnrecordedImpressionGoesToErrorPage()
        ' Hiding the table makes the insert fail; Finally restores it before the check that
        ' nothing was stored.
        Query("ALTER TABLE ad_impression RENAME TO away")
        Try
            Assert.Equal("/Errors/Default.aspx", Redirect(page))
        Finally
            Query("ALTER TABLE away RENAME TO ad_impression")
        End Try
        Assert.Empty(Query())
    End Sub

    <Fact>
    Public Sub PostbackRecordsNothing()
        ' An empty __VIEWSTATE field makes ASP.NET treat this request as a postback.
        Dim form As New FormUrlEncodedContent({New KeyValuePair(Of String, String)("__VIEWSTATE", "")})
        Assert.Equal(200, CInt(client.PostAsync(page, form).Result.StatusCode))
        Assert.Empty(Query())
    End Sub
End Class
