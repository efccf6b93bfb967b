''' <summary>
''' Stores coloured calendar events as XML in ColoredEvents.xml under the app domain's
''' DataDirectory, which must be set before a context is built because the path is read and the file
''' loaded at construction. InsertOnSubmit marks new items with id 0, and SubmitChanges gives each
''' one the current maximum id plus one before rewriting the whole file. For example, ids 1, 0, 0
''' become 1, 2, 3. DeleteOnSubmit throws on an item not in the list, since its index is -1.
''' </summary>
Public Class ColoredEvent
    Public id As Integer
    Public text, textColor As String
    Public start_date, end_date As DateTime
End Class

Public Class ColoredEventTable
    Inherits List(Of ColoredEvent)

    ' id 0 marks a new event until SubmitChanges.
    Sub InsertOnSubmit(item As ColoredEvent)
        item.id = 0
        Add(item)
    End Sub

    Sub DeleteOnSubmit(item As ColoredEvent)
        RemoveAt(IndexOf(item))
    End Sub
End Class

Public Class CustomFieldsDataContext
    Private Shared ReadOnly Serializer As New Xml.Serialization.XmlSerializer(GetType(ColoredEventTable))
    Private ReadOnly FileName As String = AppDomain.CurrentDomain.GetData("DataDirectory") & "/ColoredEvents.xml"
    Public ReadOnly ColoredEvents As ColoredEventTable = If(IO.File.Exists(FileName), Serializer.Deserialize(New IO.StringReader(IO.File.ReadAllText(FileName))), New ColoredEventTable)

    Sub SubmitChanges()
        For Each item In ColoredEvents.Where(Function(ev) ev.id = 0)
            item.id = ColoredEvents.Max(Function(ev) ev.id) + 1
        Next
        Using writer As New IO.StreamWriter(FileName)
            Serializer.Serialize(writer, ColoredEvents)
        End Using
    End Sub
End Class
