<%@ Application Inherits="DHXSchedulerSamples.SchedulerTest.Controllers.MvcApplication" %>
