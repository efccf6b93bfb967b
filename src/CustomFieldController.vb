''' <summary>
''' Shows a scheduler page with an extra "Important" checkbox, serves its events and stores the
''' edits the page sends back. Index sets up the form and turns on loading and saving, so the page
''' then calls Data to fetch events and Save for each change. Save picks a text color for the event,
''' applies the insert, delete or update through a fresh data context, and returns that color so the
''' page can recolor the event.
''' </summary>
Public Class CustomFieldController
    Inherits System.Web.Mvc.Controller

    ' GET: /CustomField/

    Function Index() As ActionResult
        Dim scheduler As New DHTMLX.Scheduler.DHXScheduler(Me)

        'default configuration, mapping between data fields and names on form can be viewed within master-page
        scheduler.Lightbox.Add(New DHTMLX.Scheduler.Controls.LightboxText("text", "Description"))

        'custom control
        Dim checkbox = New DHTMLX.Scheduler.Controls.LightboxCheckbox("highlighting", "Important")
        ' Ticking the box stores "red" into the event's textColor field.
        checkbox.MapTo = "textColor"
        checkbox.CheckedValue = "red"
        scheduler.Lightbox.Add(checkbox)

        'data loading                    
        scheduler.LoadData = True

        'enabling data saving  
        scheduler.EnableDataprocessor = True

        ' Lets the page take field values sent back by Save, such as the color set by UpdateField.
        scheduler.UpdateFieldsAfterSave()

        scheduler.InitialDate = New DateTime(2011, 9, 5)

        Return View(scheduler)
    End Function

    'GET: /CustomField/Data/

    Public Function Data() As ContentResult
        Dim eventsData = New CustomFieldsDataContext().ColoredEvents

        ' Sends every stored colored event, serialized for the scheduler.
        Return New DHTMLX.Scheduler.Data.SchedulerAjaxData(eventsData)
    End Function

    ' POST: /CustomField/Save?ids
    'Updated ids arrives in action parameters

    Function Save(id As Integer?, actionValues As FormCollection) As ContentResult
        Dim updatedAction = New DHTMLX.Common.DataAction(actionValues)

        Dim changedEvent As ColoredEvent = DirectCast(DHTMLX.Common.DHXEventsHelper.Bind(GetType(ColoredEvent), actionValues), ColoredEvent)
        Dim textColor As String = ""
        ' Red when ticked. Otherwise the start date decides: an event that started yesterday gets
        ' gray and one starting tomorrow gets blue.
        If actionValues("textColor") = "red" Then
            textColor = "red"
        Else
            If changedEvent.start_date < DateTime.Now Then
                textColor = "gray"
            Else
                textColor = "blue"
            End If
        End If
        Dim data As New CustomFieldsDataContext()

        Try
            Select Case updatedAction.Type
                Case DHTMLX.Common.DataActionTypes.Insert
                    changedEvent.textColor = textColor
                    data.ColoredEvents.InsertOnSubmit(changedEvent)
                Case DHTMLX.Common.DataActionTypes.Delete
                    changedEvent = data.ColoredEvents.SingleOrDefault(Function(ev) ev.id = updatedAction.SourceId)
                    data.ColoredEvents.DeleteOnSubmit(changedEvent)
                Case Else '  DHTMLX.Common.DataActionTypes.Update
                    Dim target = data.ColoredEvents.SingleOrDefault(Function(ev) ev.id = updatedAction.SourceId)
                    changedEvent.textColor = textColor
                    ' Copies the posted fields onto the stored event, leaving its id unchanged.
                    DHTMLX.Common.DHXEventsHelper.Update(target, changedEvent, New List(Of String) From {"id"})
            End Select

            data.SubmitChanges()
            ' Read after SubmitChanges, so the id reflects the stored row.
            updatedAction.TargetId = changedEvent.id
        Catch ex As Exception
            ' Any failure while applying or saving is reported to the page as an error action.
            updatedAction.Type = DHTMLX.Common.DataActionTypes.[Error]
        End Try

        Dim response = New DHTMLX.Common.AjaxSaveResponse(updatedAction)

        ' The computed color is sent back even when the action failed.
        response.UpdateField("textColor", textColor)

        Return response
    End Function

End Class
