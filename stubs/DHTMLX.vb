' Stand-in for the DHTMLX Scheduler .NET library.
Namespace Global.DHTMLX.Scheduler
Public Class DHXScheduler
    Public Lightbox As New List(Of Object), InitialDate As DateTime, DataAction, SaveAction As String
    Public LoadData, EnableDataprocessor, UpdateFields As Boolean

    Sub New(controller As Controller)
        Dim path = "/" & controller.GetType().Name.Replace("Controller", "/")
        DataAction = path & "Data"
        SaveAction = path & "Save"
    End Sub

    Sub UpdateFieldsAfterSave()
        UpdateFields = True
    End Sub

    Function Render() As String
        ' This stub's Render returns the object's public fields as JSON inside a pre tag, whereas
        ' the library's Render emits the scheduler's HTML and client script.
        Return "<pre>" & New Web.Script.Serialization.JavaScriptSerializer().Serialize(Me) & "</pre>"
    End Function
End Class
End Namespace

Namespace Global.DHTMLX.Scheduler.Controls
Public Class LightboxText
    Public Name, Label As String

    Sub New(name As String, label As String)
        Me.Name = name
        Me.Label = label
    End Sub
End Class

Public Class LightboxCheckbox
    Inherits LightboxText
    Public MapTo, CheckedValue As String

    Sub New(name As String, label As String)
        MyBase.New(name, label)
    End Sub
End Class
End Namespace

Namespace Global.DHTMLX.Scheduler.Data
Public Class SchedulerAjaxData
    Inherits ContentResult

    Sub New(events As IEnumerable)
        Content = New Web.Script.Serialization.JavaScriptSerializer().Serialize(events)
    End Sub
End Class
End Namespace

Namespace Global.DHTMLX.Common
Public Enum DataActionTypes
    Insert
    Update
    Delete
    [Error]
End Enum

Public Class DataAction
    Public Type As DataActionTypes, SourceId, TargetId As Long

    Sub New(form As FormCollection)
        Type = Array.IndexOf({"inserted", "updated", "deleted"}, form("!nativeeditor_status"))
        SourceId = form("id")
    End Sub
End Class

Public Module DHXEventsHelper
    Function Bind(type As Type, form As FormCollection) As Object
        Dim item = Activator.CreateInstance(type)
        For Each f In type.GetFields()
            Try
                f.SetValue(item, Convert.ChangeType(form(f.Name), f.FieldType))
            Catch
            End Try
        Next
        Return item
    End Function

    Sub Update(target As Object, source As Object, except As List(Of String))
        For Each f In source.GetType().GetFields()
            If Not except.Contains(f.Name) Then f.SetValue(target, f.GetValue(source))
        Next
    End Sub
End Module

Public Class AjaxSaveResponse
    Inherits ContentResult
    Private ReadOnly Element As XElement

    Sub New(action As DataAction)
        Element = <action type=<%= action.Type.ToString().ToLower() %> sid=<%= action.SourceId %> tid=<%= action.TargetId %>/>
        Content = Element.ToString()
    End Sub

    Sub UpdateField(name As String, value As String)
        Element.Add(New XElement(name, value))
        Content = Element.ToString()
    End Sub
End Class
End Namespace
