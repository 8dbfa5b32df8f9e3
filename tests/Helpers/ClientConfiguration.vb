Imports System.Configuration
Imports System.Reflection

' Test helper for the whole run. xunit runs the tests in an application domain of their own, and
' there Mono's System.Web takes itself to be hosted: the first web-service proxy that a test builds
' makes it put its own configuration system in place of the domain's, after which
' ConfigurationManager finds neither the appSettings nor the log4net section of tests/app.config.
' (The programs run in their default domain, where this does not happen.) xunit builds this test
' framework in the tests' domain before any test: it lets System.Web make its one swap and puts
' the domain's own configuration system back.
<Assembly: Xunit.TestFramework("Suite.Tests.ClientConfiguration", "Suite.Tests")>

Public Class ClientConfiguration
    Inherits Xunit.Sdk.XunitTestFramework

    Public Sub New(ByVal sink As Xunit.Abstractions.IMessageSink)
        MyBase.New(sink)
        Dim manager As Type = GetType(ConfigurationManager)
        Dim own As Object = manager.GetProperty("ConfigurationSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Type.GetType("System.Web.Configuration.WebConfigurationManager, System.Web, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a") _
            .GetMethod("GetSection", {GetType(String)}).Invoke(Nothing, {"system.web/webServices"})
        manager.GetMethod("ChangeConfigurationSystem", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {own})
    End Sub

End Class
