' Tries each job of What's New on the served page (stubs/serve).
Module Tests
	Const Url = "http://127.0.0.1:8089/stubs/Default.aspx"
	Dim passed, failed As Integer

	Sub Check(job As String, ok As Boolean)
		' In a one-line If, every statement after Else joined by a colon belongs to Else, so the
		' FAIL line is printed only when the check fails.
		If ok Then passed += 1 Else failed += 1 : Console.WriteLine("FAIL " & job)
	End Sub

	Function Page(query As String) As String
		Return New WebClient().DownloadString(Url & query)
	End Function

	' The listed entries' ids, in their order.
	Function Ids(html As String) As String
		' The pattern matches entry links whose href ends in EntryId=n followed by the closing
		' quote and bracket, and the ids are joined with commas in page order.
		Return String.Join(",", From m In Regex.Matches(html, "EntryId=(\d+)"">").Cast(Of Match) Select m.Groups(1).Value)
	End Function

	Function Main() As Integer
		Dim html = Page("")
		' And, unlike AndAlso, evaluates both sides, so every page in a check is fetched even
		' after one comparison fails.
		Check("all categories", Ids(html) = "5,3" And Ids(Page("?NumberOfItems=1")) = "5" And Ids(Page("?RowFilter=Icon='pdf'")) = "3,1")
		Check("one category", Ids(Page("?CategoryId=1")) = "3,2" And Ids(Page("?CategoryId=1&RowFilter=Icon='pdf'")) = "3")
		Check("icons", Page("?CategoryId=1").Contains("<img src=""/images/a.gif""") And html.Contains("<div class=""dmxicon-16-txt""") And html.Contains("DMX/module.css"))
		Check("no stylesheet for image icons", Not Page("?RowFilter=EntryId=2").Contains("module.css"))
		Dim request As HttpWebRequest = WebRequest.Create(Url & "?Command=Core_Download&EntryId=3")
		' The Location header can only be read if the redirect is not followed.
		request.AllowAutoRedirect = False
		Check("download", request.GetResponse().Headers("Location") = "/DesktopModules/Welnovel/DMX/API/Entries/Download?EntryId=3&PortalId=0&Downloadmethod=attachment")
		Check("nothing to show", Not Page("?CategoryId=9").Contains("<table"))
		Dim broken = Page("?RowFilter=Icon='")
		Check("unreadable filter", broken.Contains("Error loading What's New") And Not broken.Contains("<table"))
		' The pager's postback: the page's hidden fields, with __EVENTTARGET set to the pager's link.
		Dim form As New Specialized.NameValueCollection
		' Collects the ASP.NET hidden fields from the first page, whose names begin with two
		' underscores; a value stops at its first double quote.
		For Each m As Match In Regex.Matches(html, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)")
			form(m.Groups(1).Value) = m.Groups(2).Value
		Next
		' Takes the target of the first __doPostBack call in the page, where the quote is
		' HTML-encoded as &#39;.
		form("__EVENTTARGET") = Regex.Match(html, "__doPostBack\(&#39;([^&]+)").Groups(1).Value
		Check("paging", Ids(Text.Encoding.UTF8.GetString(New WebClient().UploadValues(Url, form))) = "2,1")
		Console.WriteLine(passed & " passed, " & failed & " failed")
		' The failure count becomes the exit code, so zero means every check passed.
		Return failed
	End Function
End Module
