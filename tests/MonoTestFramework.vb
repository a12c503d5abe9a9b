Imports System.Configuration
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Xunit.Abstractions
Imports Xunit.Sdk

<Assembly: Xunit.TestFramework("DRAVANIX.Tests.MonoTestFramework", "DRAVANIX.Tests")>
' The tests share one running program and one stand-in, so they run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xunit's own test framework with one repair for Mono: the first use of System.Web (HttpRuntime)
''' points Mono's ConfigurationManager at the machine's web.config, so the connection string and
''' appSettings of App.config vanish. That happens here once, and is undone, before any test runs.
''' </summary>
Public Class MonoTestFramework
    Inherits XunitTestFramework

    Public Sub New(ByVal messageSink As IMessageSink)
        MyBase.New(messageSink)
        If Type.GetType("Mono.Runtime") Is Nothing Then Return
        RuntimeHelpers.RunClassConstructor(GetType(System.Web.HttpRuntime).TypeHandle)
        Dim client As Object = Activator.CreateInstance(GetType(ConfigurationManager).Assembly.GetType("System.Configuration.ClientConfigurationSystem"), True)
        GetType(ConfigurationManager).GetMethod("ChangeConfigurationSystem", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {client})
    End Sub
End Class
