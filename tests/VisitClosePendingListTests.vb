Imports System.Collections.Specialized
Imports Npgsql

''' <summary>
''' The page's jobs over HTTP against the started site and its fresh sample data (scripts/test.sh).
''' </summary>
<TestFixture>
Public Class VisitClosePendingListTests

    ''' <summary>
    ''' Gives dates in the dd/MM/yyyy form that the page's date fields parse.
    ''' </summary>
    Private Shared Function DaysAgo(ByVal days As Integer) As String
        Return Date.Today.AddDays(-days).ToString("dd/MM/yyyy")
    End Function

    <Test>
    Public Sub OpenList_WithoutSession_SendsToSignIn()
        ' A new Site has no session cookie. Send doesn't follow redirects, so LastLocation keeps
        ' the sign-in URL.
        Dim s As New Site
        s.Send(Site.PagePath, Nothing, Nothing)
        StringAssert.StartsWith("/Login.aspx?ReturnUrl=", s.LastLocation)
    End Sub

    <Test>
    Public Sub OpenList_ShowsTodaysPendingVisitsOfTheUsersHospital()
        ' After SignIn, LastHtml holds the list as first opened, with From and To both set to
        ' today.
        Dim s As Site = Site.SignIn("U001")
        StringAssert.Contains("value=""" & Site.Today & """ name=""txtFrom""", s.LastHtml)
        StringAssert.Contains("value=""" & Site.Today & """ name=""txtTo""", s.LastHtml)
        Assert.IsNotNull(s.RowOf("V0002"), "today's visit")
        ' V0005 is three days old, so today's default range leaves it out. V0006 is already
        ' closed, and V0101 belongs to another hospital than U001's.
        Assert.IsNull(s.RowOf("V0005"), "a visit of three days ago")
        Assert.IsNull(s.RowOf("V0006"), "a closed visit")
        Assert.IsNull(s.RowOf("V0101"), "a visit of another hospital")
        StringAssert.Contains("<option value=""R04"">Referred to another hospital</option>", s.LastHtml)
    End Sub

    <Test>
    Public Sub OpenList_ShowsSaveOnlyWithTheCloseRight()
        ' U001 holds the right to close visits and U002 doesn't, so only U001's page renders the
        ' Save button.
        StringAssert.Contains("id=""btSave""", Site.SignIn("U001").LastHtml)
        StringAssert.DoesNotContain("id=""btSave""", Site.SignIn("U002").LastHtml)
    End Sub

    <Test>
    Public Sub Search_ByDateRangePatientAndUser()
        Dim s As Site = Site.SignIn("U001")
        s.Show(DaysAgo(3), DaysAgo(1))
        ' Checks which of the three candidates appear. A range ending yesterday must drop today's
        ' V0002 and keep V0004 and V0005.
        CollectionAssert.AreEquivalent({"V0004", "V0005"}, {"V0002", "V0004", "V0005"}.Where(Function(v) s.RowOf(v) IsNot Nothing))
        ' "104" is turned into PT00000104, as PatientNumberConvert does, and the page writes that
        ' form back into txtPtNo.
        s.Show(DaysAgo(3), Site.Today, "104")
        Assert.AreEqual(1, s.RowCount())
        Assert.IsNotNull(s.RowOf("V0005"))
        StringAssert.Contains("$('#txtPtNo').val('PT00000104')", s.LastHtml)
        ' hidUserCode alone narrows the three days to U002's two visits.
        s.Show(DaysAgo(3), Site.Today, "", "U002")
        Assert.AreEqual(2, s.RowCount())
        Assert.IsNotNull(s.RowOf("V0002"))
        Assert.IsNotNull(s.RowOf("V0004"))
    End Sub

    <Test>
    Public Sub Search_FromAfterTo_WarnsAndShowsNoRows()
        Dim s As Site = Site.SignIn("U001")
        s.Show(Site.Today, DaysAgo(1))
        ' When From is after To, the page warns and runs no search, so no rows are rendered.
        StringAssert.Contains("ShowError('Warning','From Date Must be Less than To Date ')", s.LastHtml)
        Assert.AreEqual(0, s.RowCount())
    End Sub

    <Test>
    Public Sub Search_NothingFound_Warns()
        Dim s As Site = Site.SignIn("U001")
        s.Show(DaysAgo(3), Site.Today, "999")
        StringAssert.Contains("ShowError('Warning','No details found in given criteria')", s.LastHtml)
        Assert.AreEqual(0, s.RowCount())
    End Sub

    <Test>
    Public Sub Search_MissingOrWrongFromDate_Warns()
        Dim s As Site = Site.SignIn("U001")
        s.Show("", Site.Today)
        StringAssert.Contains("ShowError('Warning','Must Enter From Date ')", s.LastHtml)
        ' The format is right, but 31/02 names no real day, so the date fails to parse and gets
        ' the format warning.
        s.Show("31/02/2026", Site.Today)
        StringAssert.Contains("ShowError('Warning','Error in From Date Format !')", s.LastHtml)
    End Sub

    <Test>
    Public Sub Save_ClosesTickedVisitsWithOneEntryPerReceipt()
        ' The saving postback names btnadvsav as __EVENTTARGET. The row's fields are keyed by the
        ' repeater prefix that RowOf returns.
        Dim withoutRight As Site = Site.SignIn("U002")
        Dim row2 As String = withoutRight.RowOf("V0002")
        withoutRight.PostBack(New NameValueCollection From {{"__EVENTTARGET", "btnadvsav"}, {row2 & "$chkclose", "on"},
                                                            {row2 & "$drp_reason", "R01"}, {row2 & "$txtremarks", "Closed without the right"}})
        ' A user without the close right gets an Info message instead of a save, and V0002 stays
        ' open for the later checks.
        StringAssert.Contains("ShowError('Info','Data cannot be saved')", withoutRight.LastHtml)

        Dim s As Site = Site.SignIn("U001")
        Dim values As New NameValueCollection From {{"__EVENTTARGET", "btnadvsav"}}
        ' Ticks two visits in a single postback, each with reason R01 and remarks that tell the
        ' two apart.
        For Each visit As String In {"V0001", "V0003"}
            Dim row As String = s.RowOf(visit)
            values(row & "$chkclose") = "on"
            values(row & "$drp_reason") = "R01"
            values(row & "$txtremarks") = "Closed by test " & visit
        Next
        s.PostBack(values)

        StringAssert.Contains("ShowError('Info','Data saved successfully')", s.LastHtml)
        Assert.IsNull(s.RowOf("V0001"))
        Assert.IsNull(s.RowOf("V0003"))
        Assert.IsNotNull(s.RowOf("V0002"))
        ' Reads op_visit_close directly to see the rows that the save wrote.
        Using conn As New NpgsqlConnection("Host=127.0.0.1;Database=cas;Username=cas;Password=cas")
            conn.Open()
            ' Joins each row into one string. coalesce turns a null rpc_slno into '-', and ORDER
            ' BY 1 sorts by the whole string.
            Dim cmd As New NpgsqlCommand("SELECT vsc_slno || ':' || coalesce(rpc_slno, '-') || ':' || reason || ':' || remarks || ':' || closed_uscode" &
                                         " FROM op_visit_close WHERE vsc_slno IN ('V0001', 'V0003') ORDER BY 1", conn)
            Dim entries As New List(Of String)
            Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    entries.Add(reader.GetString(0))
                End While
            End Using
            ' V0001 has two receipts, so it gets one entry for each. V0003 has none, so it gets a
            ' single entry with no receipt.
            CollectionAssert.AreEqual({"V0001:RC0001:R01:Closed by test V0001:U001", "V0001:RC0002:R01:Closed by test V0001:U001",
                                       "V0003:-:R01:Closed by test V0003:U001"}, entries)
        End Using
    End Sub

    <Test>
    Public Sub GetOPBills_WarnsOfAnUncollectedBillOfTheDoctor()
        ' A new Site with no signed-in session still gets answers from the web methods.
        Dim s As New Site
        Dim answer As Dictionary(Of String, Object) = s.CallMethod("GetOPBills", "V0002", "D02", "PT00000102")
        Assert.AreEqual("D02", answer("docode"))
        Assert.AreEqual("Can't Close the Visit, OP Bills Yet Not Collected", answer("msg"))
        answer = s.CallMethod("GetOPBills", "V0005", "D01", "PT00000104")
        Assert.AreEqual("D01", answer("docode"))
        answer = s.CallMethod("GetOPBills", "V0001", "D01", "PT00000101")
        ' When the doctor has no uncollected bill, docode comes back as "0" and msg as empty.
        Assert.AreEqual("0", answer("docode"))
        Assert.AreEqual("", answer("msg"))
    End Sub

    <Test>
    Public Sub GetPendBills_GivesTheBillTableWithTheGrandTotal()
        Dim s As New Site
        ' GetPendBills returns the bills as an HTML table. Amounts carry a thousands separator and
        ' three decimals.
        Dim table As String = s.CallMethod("GetPendBills", "V0002", "", "PT00000102")("pendbills").ToString
        StringAssert.Contains("Patient Name : Mary Lane", table)
        StringAssert.Contains("<td style='width: 15%;'>B0004</td>", table)
        StringAssert.Contains("<td>1,385.250</td>", table)
        ' A visit without uncollected bills gets plain text instead of a table.
        Assert.AreEqual("No Pending Bills", s.CallMethod("GetPendBills", "V0003", "", "PT00000103")("pendbills"))
    End Sub
End Class
