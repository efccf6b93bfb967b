Imports DHXSchedulerSamples.SchedulerTest.Controllers
Imports Xunit

''' <summary>
''' Tests CustomFieldController against a newly created temporary DataDirectory, set in the
''' constructor that xUnit runs for every test, so each test starts with no events file. Save
''' prefixes the status key to a query string and reduces the XML reply to its type, sid, tid and
''' element text. Inserting into an empty store returns id 1. A second delete of the same id returns
''' an error with tid 0.
''' </summary>
Public Class CustomFieldControllerTests
    Sub New()
        AppDomain.CurrentDomain.SetData("DataDirectory", IO.Directory.CreateDirectory(IO.Path.GetTempFileName() & ".d").FullName)
    End Sub

    Private Shared Function Save(form As String) As String
        Dim answer = XElement.Parse(New CustomFieldController().Save(Nothing, New FormCollection(Web.HttpUtility.ParseQueryString("!nativeeditor_status=" & form))).Content)
        Return answer.@type & " " & answer.@sid & " " & answer.@tid & " " & answer.Value
    End Function

    <Fact>
    Sub IndexRendersImportantCheckbox()
        Dim page = CType(New CustomFieldController().Index(), ViewResult).Model.Render()
        Assert.Contains("{""MapTo"":""textColor"",""CheckedValue"":""red""", page)
    End Sub

    <Fact>
    Sub SaveAnswersIdsAndColours()
        Assert.Equal("insert 7 1 red", Save("inserted&id=7&start_date=2011-09-05&textColor=red"))
        Assert.Equal("insert 9 2 blue", Save("inserted&id=9&start_date=2100-09-05"))
        Assert.Equal("update 1 1 gray", Save("updated&id=1&start_date=2011-09-05"))
        Assert.Equal("delete 2 2 gray", Save("deleted&id=2"))
        Assert.Equal("error 2 0 gray", Save("deleted&id=2"))
    End Sub

    <Fact>
    Sub DataListsUpdatedEvent()
        Save("inserted&text=a")
        Save("updated&id=1&text=b")
        Assert.Matches("^\[{""id"":1,""text"":""b"",[^{]*}]$", New CustomFieldController().Data().Content)
    End Sub
End Class
