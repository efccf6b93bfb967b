<%@ Page Inherits="System.Web.Mvc.ViewPage<DHTMLX.Scheduler.DHXScheduler>" %>
<%= Model.Render() %>
