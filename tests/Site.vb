Imports System.Net
Imports System.Text.RegularExpressions
Imports MySqlConnector

''' <summary>The site that start.sh started and its database, as the tests use them.</summary>
Public Class Site
    Public Const Url As String = "http://127.0.0.1:8088/"
    Public Const Page As String = "tvpharmacydispensing.aspx"
    Private Shared ReadOnly ConnectionString As String = XDocument.Load(IO.Path.Combine(AppContext.BaseDirectory, "../../../../src/Web.config")) _
        .Descendants("add").First(Function(e) e.@name = "CAS").@connectionString

    Public Shared Function NewClient(Optional follow As Boolean = True) As HttpClient
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = follow}) With {.BaseAddress = New Uri(Url)}
    End Function

    ''' <summary>Signs in through the sign-in stand-in and returns the page it leads to.</summary>
    Public Shared Function SignIn(client As HttpClient, query As String, Optional returnUrl As String = Page) As Task(Of String)
        Return client.GetStringAsync("Login.aspx?" & query & "&ReturnUrl=" & WebUtility.UrlEncode("/" & returnUrl))
    End Function

    ''' <summary>Posts the page's form back as a browser would, with the changes (name, value, name, value, …).</summary>
    Public Shared Async Function PostBack(client As HttpClient, html As String, ParamArray changes() As String) As Task(Of String)
        Dim fields As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(html, "<input [^>]*>")
            Dim type As String = Attribute(tag.Value, "type"), name As String = Attribute(tag.Value, "name")
            If name Is Nothing OrElse tag.Value.Contains("disabled") Then Continue For
            If type = "hidden" OrElse type = "text" OrElse tag.Value.Contains("checked") AndAlso type = "radio" Then
                fields(name) = If(Attribute(tag.Value, "value"), "")
            End If
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        Dim response As HttpResponseMessage = Await client.PostAsync(Page, New FormUrlEncodedContent(fields))
        Return Await response.Content.ReadAsStringAsync()
    End Function

    ''' <summary>Searches the bills of outlet O+key from the page, with the changes.</summary>
    Public Shared Function Search(client As HttpClient, html As String, key As String, ParamArray changes() As String) As Task(Of String)
        Return PostBack(client, html, {"txtOutlet", "Outlet " & key, "hdnOutlet", "O" & key, "btnSearch", "Search"}.Concat(changes).ToArray())
    End Function

    ''' <summary>Calls a page method with the paramData given (name, value, …) and returns its answer.</summary>
    Public Shared Async Function CallMethod(client As HttpClient, method As String, ParamArray paramData() As String) As Task(Of String)
        Dim data As New Dictionary(Of String, String)
        For i As Integer = 0 To paramData.Length - 1 Step 2
            data(paramData(i)) = paramData(i + 1)
        Next
        Dim body As New StringContent(Text.Json.JsonSerializer.Serialize(New With {.paramData = data}), Text.Encoding.UTF8, "application/json")
        Dim response As HttpResponseMessage = Await client.PostAsync(Page & "/" & method, body)
        Return Text.Json.JsonDocument.Parse(Await response.Content.ReadAsStringAsync()).RootElement.GetProperty("d").ToString()
    End Function

    Private Shared Function Attribute(tag As String, attributeName As String) As String
        Dim found As Match = Regex.Match(tag, "\s" & attributeName & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    Public Shared Function Sql(statement As String, ParamArray values() As Object) As Object
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Dim command As New MySqlCommand(statement, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new location L+key with outlet O+key ("Outlet key") and its room "Room key", a second room of another outlet,
    ''' and today's bills of outlet O+key: BA+key and BB+key pending for patients PA+key and PB+key, BC+key of PA+key dispensed.</summary>
    Public Shared Function Seed() As String
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
        Sql("INSERT INTO OUTLET VALUES (@p0, @p1)", "O" & key, "Outlet " & key)
        Sql("INSERT INTO TV_ROOM (TRC_LOCATION, TRC_DISPLAYTYPE, TRC_DISPLAYNAME, OU_CODE) VALUES (@p0, 'PDR', @p1, @p2), (@p0, 'PDR', @p3, 'OTHER')",
               "L" & key, "Room " & key, "O" & key, "Other " & key)
        Sql("INSERT INTO PATIENT (PT_NO, PTC_NAME, PTC_AGE, PTC_SEX, PTC_ADD1) VALUES (@p0, @p1, '40', 'Female', 'Main Street'), (@p2, @p3, '7', 'Male', '')",
               "PA" & key, "ANNA A" & key, "PB" & key, "BEN B" & key)
        For Each bill As String In {"A", "B", "C"}
            Sql("INSERT INTO PHARMACY_BILL (BMC_SLNO, BMC_BILLNO, BMD_DATE, BMC_TOKENNO, OU_CODE, PT_NO, BMC_DOCTOR, BMN_AMOUNT, BMC_DISPENSED)" &
                   " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, 'Dr Rao & Dr Iyer', 125.5, @p6)", "S" & bill & key, "B" & bill & key, Date.Today.AddHours(1),
                   "T" & bill & key, "O" & key, If(bill = "B", "PB", "PA") & key, If(bill = "C", "Y", "N"))
        Next
        Return key
    End Function
End Class
